Imports System.Security.Permissions
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports Microsoft.InteropFormTools

Public Class clsDataServer
    'local variable(s) to hold property value(s)
    Const OBJNAME As String = "TALNORELDataServer"
    Private conMain As ADODB.Connection
    Private conData As ADODB.Connection
    Private SQLConnection As ADODB.Connection
    Private rstData As ADODB.Recordset
    Private DataTable As DataTable
    Private gstrSQL As String
    Private gstrServerType As String
    Private gstrConnectData As String
    Private gstrConnectClient As String
    Private gstrConnectRPT As String
    Private gstrReportPath As String
    Private gstrEXEPath As String
    Private gstrCurrentMMR As String
    Private gstrProvider As String
    Private gstrConnectSYS As String
    Private gobjDataServer As Object
    Private dset As DataSet
    Private strConnectionStr As String

    ''' <summary>
    ''' Must be set before OpenCon_Data, which copies it into gstrConnectSYS and opens the
    ''' connection from it.
    ''' </summary>
    Public Property passConnectionStr() As String
        Get
            passConnectionStr = strConnectionStr
        End Get
        Set(ByVal Value As String)
            strConnectionStr = Value
        End Set
    End Property

    'User-defined method(s)
    Public Function OpenCon_Data() As Boolean
        Dim errNum As Long
        Dim errDesc As String

        Dim OpenData_ok As Boolean

        OpenData_ok = False
        On Error GoTo ErrorHandler

        Application.DoEvents()

        gstrConnectSYS = strConnectionStr
        ' A connection from an earlier call is closed before it is replaced.
        If Not conMain Is Nothing Then conMain.Close()
        conMain = New ADODB.ConnectionClass
        conMain.ConnectionString = gstrConnectSYS

        ' Zero timeouts make ADO wait without limit for the connection and for each command, so a
        ' hung server blocks the caller.
        conMain.ConnectionTimeout = 0
        conMain.CommandTimeout = 0
        conMain.Open()

        Return True

' Any failure is re-raised with its original number and description but with OBJNAME as its
' source, so callers get an error rather than False.
ErrorHandler:
        errNum = Err.Number
        errDesc = Err.Description
        ' Clearing the handler first lets the raised error leave the function instead of jumping
        ' back into ErrorHandler.
        On Error GoTo 0
        Err.Raise(errNum, OBJNAME, errDesc)
        Return OpenData_ok
    End Function

    ''' <summary>
    ''' Needs OpenCon_Data to have run, since the recordset opens on conMain; the result is always
    ''' table zero, named RClickItems, and dset is replaced on each call.
    ''' </summary>
    Function GetDataTable(ByVal strSQL As String) As DataTable

        Dim objADO As New OleDb.OleDbDataAdapter
        Dim dtbl As DataTable
        Dim rstData As New ADODB.RecordsetClass

        rstData.Open(strSQL, conMain, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        dset = New DataSet
        objADO.Fill(dset, rstData, "RClickItems")
        dtbl = dset.Tables(0)

        Return dtbl

    End Function

    ''' <summary>
    ''' Works like GetDataTable, but the table is named strGridName and the whole DataSet is
    ''' returned; the recordset and DataSet stay in fields until the next call.
    ''' </summary>
    Function GetDataADODB(ByVal strSQL As String, ByVal strGridName As String) As DataSet

        Dim objADO As New OleDb.OleDbDataAdapter
        rstData = New ADODB.RecordsetClass

        rstData.Open(strSQL, conMain, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        dset = New DataSet
        objADO.Fill(dset, rstData, strGridName)


        Return dset

    End Function

    Public Sub Terminate()

        If Not conMain Is Nothing Then conMain.Close()
        Finalize()

    End Sub

End Class
