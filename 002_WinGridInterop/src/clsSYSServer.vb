Imports System.Data.OleDb
Imports ADODB
''' <summary>
''' Runs SQL through the single ADO connection held in conSYS; OpenCon_SYS must succeed first,
''' because every other method opens its recordset on that connection.
''' </summary>
Public Class clsSYSServer
  '**********************************************************************************************************************
  'CLASS_NAME: clsNFBSSYSServer
  'DESCRIPTION: Class to Handle Recordsets for Configuration Files
  '**********************************************************************************************************************

  '**********************************************************************************************************************
  'For OLEDB Connections
  Private Const OBJNAME As String = "NFBSSYSServer"
  '**********************************************************************************************************************

  '*******************************
  '* Variable Declarations *
  Private gstrConnectData As String
  Private gstrProvider As String
  '*********************************************************
  '* OLEDB Connection Declarations *
  Private gstrConnectSYS As String
  Private gstrSQL As String
  Private gobjSYSServer As Object
  '*********************************************************
  '* Logon information *
  Private gstrUserName As String
  Private gstrGroupID As String
  Private gbooProcessRst As Boolean
  Private gintResult As Integer
  '***********************************
  Private strDBPath As String

  '**********************************************************************************************************************
  Private conSYS As ADODB.Connection
  '**********************************************************************************************************************

  Public Property Connect_String() As String
        Get
            ' OpenCon_SYS overwrites this value with the registry setting, so a string set through
            ' the property is replaced when the connection opens.
            Return gstrConnectSYS
        End Get
        Set(ByVal value As String)
            gstrConnectSYS = value
        End Set
  End Property

  ''' <summary>
  ''' Reads the connection string from the registry, opens the connection and returns True; on
  ''' failure the error is raised again with OBJNAME as its source, so callers get an exception
  ''' rather than False.
  ''' </summary>
  Public Function OpenCon_SYS() As Boolean
    Dim lngErrorNumber As Long, strErrorText As String
    Dim booOpenCon_SYS As Boolean = False
    On Error GoTo OpenCon_SYS_Err
    ' Get path from registry
    strDBPath = GetSetting("NFBSDataServer", "Settings", "SYSDBPath", "")
    gstrConnectSYS = strDBPath
    ' A connection from an earlier call is closed before it is replaced.
    If Not conSYS Is Nothing Then conSYS.Close()
    conSYS = New Connection
    conSYS.ConnectionString = gstrConnectSYS
    ' ADO measures this timeout in seconds.
    conSYS.ConnectionTimeout = 5
    conSYS.Open()
    OpenCon_SYS = True
    Exit Function
OpenCon_SYS_Err:
    lngErrorNumber = Err.Number
    strErrorText = Err.Description
    On Error GoTo 0
    Err.Raise(lngErrorNumber, OBJNAME, strErrorText)
    OpenCon_SYS = booOpenCon_SYS
  End Function

  ''' <summary>
  ''' Opens the statement as an updatable recordset on conSYS and calls Update; failures are raised
  ''' again with OBJNAME as their source.
  ''' </summary>
  Public Function PutRst(ByVal strSQL As String, ByVal varFields As Object, ByVal intFields As Integer, ByVal strOperator As String) As Object
    Dim lngErrorNumber As Long
    Dim strErrorText As String
    Dim intCount As Integer
    '*****************************
    Dim rstSYS As ADODB.Recordset
    Dim booPutRst As Object = False
    On Error GoTo PutRst_Err

    rstSYS = New ADODB.Recordset
    rstSYS.CursorType = CursorTypeEnum.adOpenKeyset
    rstSYS.LockType = LockTypeEnum.adLockOptimistic

    ' Because the cursor and lock types are passed as unspecified, the keyset cursor and
    ' optimistic locking set above stay in effect.
    rstSYS.Open(strSQL, conSYS, CursorTypeEnum.adOpenUnspecified, LockTypeEnum.adLockUnspecified)
    '***************************************************
    For intCount = 1 To intFields
    Next intCount
    rstSYS.Update()
    rstSYS.Close()
    PutRst = True
    Exit Function
PutRst_Err:
    lngErrorNumber = Err.Number
    strErrorText = Err.Description
    On Error GoTo 0
    Err.Raise(lngErrorNumber, OBJNAME, strErrorText)
    PutRst = booPutRst
  End Function
  '*******************************************************************************

  '*******************************************************************************

  Public Function GetDataTable_SYS(ByVal strSQL As String, ByRef dtData As DataTable) As Boolean
    'Returns a data table corresponding to the passed sql string.
    Dim MyAdapter As OleDbDataAdapter
    Dim MyDataSet As DataSet
    Dim lngErrorNumber As Long
    Dim strErrorText As String
    Dim blnGetDataTable_SYS As Boolean = False
    Dim tmpAdo As Recordset

    On Error GoTo GetDataTable_SYS_Err

    ' The query runs as a forward-only, read-only ADO recordset, and the OleDbDataAdapter.Fill
    ' overload for ADO recordsets copies its rows into a DataSet table named "RClickItems".
    MyAdapter = New OleDbDataAdapter
    tmpAdo = New Recordset
    tmpAdo.Open(strSQL, conSYS, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly, 0)
    MyDataSet = New DataSet
    MyAdapter.Fill(MyDataSet, tmpAdo, "RClickItems")
    ' The table created by Fill is the only one in the new DataSet, so index 0 is the query result
    ' handed back through dtData.
    dtData = MyDataSet.Tables(0)
    Return True
GetDataTable_SYS_Err:
    ' Errors are raised again with OBJNAME as their source, so the caller gets an exception rather
    ' than a False result.
    lngErrorNumber = Err.Number
    strErrorText = Err.Description
    On Error GoTo 0
    Err.Raise(lngErrorNumber, OBJNAME, strErrorText)
    GetDataTable_SYS = blnGetDataTable_SYS
  End Function

  ''' <summary>
  ''' Runs a statement by opening it as a recordset on conSYS with a keyset cursor and optimistic
  ''' locking; the recordset is never read, and failures are raised again rather than returned as
  ''' False.
  ''' </summary>
  Public Function Execute_SQL(ByVal strSQL As String) As Boolean
    'Executes static sql statements.  Just perform a simple shortcut to save time.
    'strSQL - The SQL to be executed
    'Returns True/False success of the SQL execution
    Dim rstSYS As ADODB.Recordset, lngErrorNumber As Long
    Dim strErrorText As String, booExecute_SQL As Boolean = False
    On Error GoTo Execute_SQL_Err
    rstSYS = New ADODB.Recordset
    rstSYS.CursorType = CursorTypeEnum.adOpenKeyset
    rstSYS.LockType = LockTypeEnum.adLockOptimistic
    rstSYS.Open(strSQL, conSYS, CursorTypeEnum.adOpenUnspecified, LockTypeEnum.adLockUnspecified)
    Execute_SQL = True

    Exit Function
Execute_SQL_Err:
    lngErrorNumber = Err.Number
    strErrorText = Err.Description
    On Error GoTo 0
    Err.Raise(lngErrorNumber, OBJNAME, strErrorText)
    Execute_SQL = booExecute_SQL
  End Function

  Public Sub Terminate()
        If Not conSYS Is Nothing Then conSYS.Close()
        Finalize()
    End Sub
End Class
