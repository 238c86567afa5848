Option Explicit On

Imports System.Drawing.Text
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolTip
Imports System.Windows.Forms
Imports ADODB
Imports System.IO
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Drawing

''' <summary>
''' Hosts an Infragistics grid inside a COM-visible UserControl. The host sets the pass* properties
''' (connection strings, grid name, key column, files path, caption, query number), calls
''' InitServers and then InitializeDataGridView, and gets results back through events. Binding the
''' data makes the grid raise InitializeLayout, which restores the saved column layout, applies
''' formats and selects the first row. Sorting, moving columns and filtering save the layout again.
''' Double-clicks, the context menu and the keyboard all read the key column named by strColumnID
''' and raise events to the host.
''' </summary>
<ComClass("78d9c2d6-a729-4b2a-83f2-2c0d7b728980", "f4e8b406-230a-453c-9aa0-2d4929b08732", "9ff69c04-5053-4b33-9115-bd0f6181aadd")> _
Public Class InteropUserControl
    Inherits UserControl

    ' These GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "78d9c2d6-a729-4b2a-83f2-2c0d7b728980"
    ''' <summary>
    ''' ClassId, InterfaceId and EventsId repeat the three strings of the ComClass attribute in the
    ''' same order, so a change to one must be made to the other as well.
    ''' </summary>
    Public Const InterfaceId As String = "f4e8b406-230a-453c-9aa0-2d4929b08732"
    Public Const EventsId As String = "9ff69c04-5053-4b33-9115-bd0f6181aadd"

    '______________________________________________________________________________________________
    '--need to register ocx from VB project
    <ComRegisterFunctionAttribute()> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ' Runs when the assembly is registered for COM, because of ComRegisterFunctionAttribute.
        ' The toolkit helper is given the class type so it can add the control's registry entries.
        ComRegistration.RegisterControl(t)
    End Sub
    '--need to unregister ocx from VB project
    <ComUnregisterFunctionAttribute()> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)
        ' Counterpart of Register. It runs at COM unregistration and removes what RegisterControl
        ' added for the same type.
        ComRegistration.UnregisterControl(t)
    End Sub

    '______________________________________________________________________________________________

    Public Delegate Sub SendIDEventHandler(ByVal intPassingID As Integer, ByVal strGridName As String, ByVal lngCurrentSQL As Integer, ByVal lngBandIndex As Integer)
    ''' <summary>
    ''' Raised from ContextMenuStrip1_ItemClicked with the clicked item's Tag. The second argument
    ''' is either 0 or the active row's value in the strColumnID column.
    ''' </summary>
    Public Delegate Sub RClickMenuHandler(ByVal strRClick As String, ByVal lngCurrentID As Integer)
    ''' <summary>
    ''' Carries a filter of the form " ({Table.Key} = 5 OR {Table.Key} = 8) " built from every
    ''' filtered-in row, plus the report name read from tblRClickMenuDet.
    ''' </summary>
    Public Delegate Sub RClickReportHandler(ByVal CompletefilterString As String, ByVal ReportName As String)
    ''' <summary>
    ''' Carries a filter of the form " (tblAgency.AgencyID = 3 OR tblAgency.AgencyID = 4) " built
    ''' from every filtered-in row when the membership fee item is chosen.
    ''' </summary>
    Public Delegate Sub ApplySpecialFeeHandler(ByVal CompletefilterString As String)
    ''' <summary>
    ''' Raised after a load through InitializeDataGridView, after each filter change and after Clear
    ''' Filters, always with Rows.FilteredInRowCount.
    ''' </summary>
    Public Delegate Sub SendRecordCountHandler(ByVal lngRecordCount As Integer)

    ''' <summary>
    ''' Raised by a double-click on a data row, and by Enter through the same handler. It sends the
    ''' row's key value, the grid name, the host's query number and the row's band index.
    ''' </summary>
    Public Event SendIGridID As SendIDEventHandler
    Public Event RClickMenu As RClickMenuHandler
    Public Event RClickReport As RClickReportHandler
    Public Event ApplySpecialFee As ApplySpecialFeeHandler
    Public Event SendRecordCount As SendRecordCountHandler

    ''' <summary>
    ''' Click and DblClick pass the UserControl's own Click and DoubleClick on to the COM host as
    ''' events without arguments.
    ''' </summary>
    Public Event Click()
    Public Event DblClick()

    Private Sub InteropUserControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub
    Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        RaiseEvent DblClick()
    End Sub

    ''' <summary>
    ''' Host-supplied query number. It is part of the layout file name (caption followed by this
    ''' number plus ".ugd") and is sent back in SendIGridID.
    ''' </summary>
    Dim lngCurrentSQL As Integer
    ''' <summary>
    ''' Overwritten by every row activation and double-click, so it always holds the band of the
    ''' last row touched.
    ''' </summary>
    Dim lngBandIndex As Integer

    ''' <summary>
    ''' Set from the key column on a double-click or on Shift+F10; the host can read it through
    ''' passID.
    ''' </summary>
    Dim intPassingID As Integer
    ''' <summary>
    ''' Given to gobjSYSServer.Connect_String each time InitializeDataGridView runs.
    ''' </summary>
    Dim gstrConnectSYS As String
    ''' <summary>
    ''' Given to gobjDataServer.passConnectionStr on each load, and also opened directly by GetData
    ''' as a SqlClient connection string.
    ''' </summary>
    Dim strConnectionStr As String
    ''' <summary>
    ''' Used by Check_Security2, where it is placed inside square brackets with any "]" doubled.
    ''' </summary>
    Dim gstrUserName As String
    ''' <summary>
    ''' Passed to the data server with the query, used to build the row search object, used as the
    ''' Find dialog title and Excel sheet name, and compared with "Replenish" after a load.
    ''' </summary>
    Dim strGridName As String
    ''' <summary>
    ''' Chooses the right-click menu group unless strColumnID overrides it. A value starting with
    ''' "mnuQuery" must be followed by a numeric UserQueryID, and "Inquiry2" turns rows yellow.
    ''' </summary>
    Dim strNameMenu As String
    ''' <summary>
    ''' Folder for the .ugd layout files and for Build.xls. Paths are built by adding a backslash,
    ''' so the value should not end in one.
    ''' </summary>
    Dim strFilesPath As String
    ''' <summary>
    ''' File-name prefix for the saved layout. For example, caption "Orders" with query 7 in folder
    ''' "Layouts" gives "Layouts\Orders7.ugd".
    ''' </summary>
    Dim strGridCaption As String
    ''' <summary>
    ''' Holds the latest filtered-in row count. Many handlers overwrite it, so a value set by the
    ''' host through passRecordCount lasts only until the next load or filter change.
    ''' </summary>
    Dim intRecordCount As Integer
    ''' <summary>
    ''' Name of the key column read from rows. "AgencyID" and "DonorID" switch the menu group and
    ''' enable Return_IDs. The membership fee action sets it to "AgencyID" permanently.
    ''' </summary>
    Dim strColumnID As String
    ''' <summary>
    ''' Only read and written through passSpecialFormat in this class.
    ''' </summary>
    Dim strSpecialFormat As String


    ''' <summary>
    ''' Changing this after a layout has been loaded changes which .ugd file later sort, move and
    ''' filter saves write to.
    ''' </summary>
    Public Property passCurrentSQL() As Integer
        Get
            passCurrentSQL = lngCurrentSQL
        End Get
        Set(ByVal value As Integer)
            lngCurrentSQL = value
        End Set
    End Property
    Public Property passBandIndex() As Integer
        Get
            passBandIndex = lngBandIndex
        End Get
        Set(ByVal value As Integer)
            lngBandIndex = value
        End Set
    End Property
    ''' <summary>
    ''' InitializeDataGridView takes the query as a parameter with the same name, so the host must
    ''' pass the SQL there; this property only stores it in the field.
    ''' </summary>
    Public Property passSQLQuery() As String
        Get
            passSQLQuery = strSQLQuery
        End Get
        Set(ByVal value As String)
            strSQLQuery = value
        End Set
    End Property
    ''' <summary>
    ''' Visible and Enabled are declared again here so they are among this class's own public
    ''' members. Both only forward to the base control.
    ''' </summary>
    Public Overloads Property Visible() As Boolean
        Get
            Visible = MyBase.Visible 'Returns whether the control is visible or not (We're using UserControl as the base control - which is then implemented ActiveX control"
            '                        'in the end application, is terms on it being visible) on our ActiveX control.
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value  'Set the visibility of the control.
        End Set
    End Property
    Public Overloads Property Enabled() As Boolean
        Get
            Enabled = MyBase.Enabled 'Gets whether the control is enabled or not.
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value  'Set whether control is enabled or not
        End Set
    End Property
    '-- Background Property
    Public Overrides Property BackgroundImage() As Drawing.Image
        Get
            'Simply return Nothing when a user attempts to get the property. Alternatively, you can choose to omit the Get method altogether.
            Return Nothing
        End Get
        Set(ByVal value As Drawing.Image)
            ' Only a non-Nothing image shows the message. Either way the base image is then
            ' cleared.
            If value IsNot Nothing Then
                MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
            End If

            MyBase.BackgroundImage = Nothing
            'Setting MyBase.BackgroundImage to Nothing has to be done in a separate statement.
        End Set
    End Property
    ''' <summary>
    ''' The host reads this after SendIGridID or after Shift+F10 to learn which row's key was taken.
    ''' </summary>
    Public Property passID() As Integer
        Get
            passID = intPassingID
        End Get
        Set(ByVal value As Integer)
            intPassingID = value
        End Set
    End Property
    Public Property passConnectSYS() As String
        Get
            passConnectSYS = gstrConnectSYS
        End Get
        Set(ByVal value As String)
            gstrConnectSYS = value
        End Set
    End Property
    Public Property passConnectionString() As String
        Get
            passConnectionString = strConnectionStr
        End Get
        Set(ByVal value As String)
            strConnectionStr = value
        End Set
    End Property
    Public Property passUserName() As String
        Get
            passUserName = gstrUserName
        End Get
        Set(ByVal value As String)
            gstrUserName = value
        End Set
    End Property
    Public Property passGridName() As String
        Get
            passGridName = strGridName
        End Get
        Set(ByVal value As String)
            strGridName = value
        End Set
    End Property
    Public Property passNameMenu() As String
        Get
            passNameMenu = strNameMenu
        End Get
        Set(ByVal value As String)
            strNameMenu = value
        End Set
    End Property
    Public Property passFilesPath() As String
        Get
            passFilesPath = strFilesPath
        End Get
        Set(ByVal value As String)
            strFilesPath = value
        End Set
    End Property
    Public Property passGridCaption() As String
        Get
            passGridCaption = strGridCaption
        End Get
        Set(ByVal value As String)
            strGridCaption = value
        End Set
    End Property
    ''' <summary>
    ''' Setting this affects nothing else, because the field is recomputed from the grid on each
    ''' load and filter change.
    ''' </summary>
    Public Property passRecordCount() As Integer
        Get
            passRecordCount = intRecordCount
        End Get
        Set(ByVal value As Integer)
            intRecordCount = value
        End Set
    End Property
    Public Property passColumnID() As String
        Get
            passColumnID = strColumnID
        End Get
        Set(ByVal value As String)
            strColumnID = value
        End Set
    End Property
    Public Property passSpecialFormat() As String
        Get
            passSpecialFormat = strSpecialFormat
        End Get
        Set(ByVal value As String)
            strSpecialFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Declared again so Refresh is a member of this class; it only calls the base.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' Hands focus bookkeeping to the toolkit helper when the control loses focus inside the
    ''' ActiveX host.
    ''' </summary>
    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.LostFocus

        ActiveXControlHelpers.HandleFocus(Me)

    End Sub

    ''' <summary>
    ''' Handles-clause events are already wired when InitializeComponent adds the grid and button,
    ''' so ControlAdded fires for both.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        ' Calls the creation hook directly after the designer setup instead of waiting for the
        ' host to create the handle.
        MyBase.OnCreateControl()

    End Sub

    ''' <summary>
    ''' Raises Enter for message &amp;H7, and for message &amp;H210 when it is a mouse button notice
    ''' and focus is not yet inside. It disposes the control once on message &amp;H2. Every message
    ''' still goes to the base WndProc afterwards.
    ''' </summary>
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand,
    Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = &H7 Then
            MyBase.OnEnter(New System.EventArgs)
        ElseIf m.Msg = &H210 Then
            ' Only WParam values &H201 and &H204 count, and only while focus is outside the
            ' control, so Enter is not raised again for clicks within it.
            If m.WParam.ToInt32 = &H201 OrElse m.WParam.ToInt32 = &H204 Then
                If Not Me.ContainsFocus Then
                    MyBase.OnEnter(New System.EventArgs)
                End If
            End If
        ElseIf m.Msg = &H2 Then
            ' The IsDisposed and Disposing guard means a second &H2 message cannot dispose the
            ' control again.
            If Not IsDisposed AndAlso Not Disposing Then
                Me.Dispose()
            End If
        End If

        ' Runs even after Dispose above, so the base control still sees the message that caused
        ' it.
        MyBase.WndProc(m)

    End Sub

    ''' <summary>
    ''' Each child, here the grid and the Clear Filters button, gets ValidationHandler wired so
    ''' leaving any of them can run the Leave and Validating sequence for the whole control.
    ''' </summary>
    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        'Note: If you plan to have groupbox or panel controls inside your user control, be sure to
        'omit this line in those controls
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub


    ''' <summary>
    ''' Runs Leave, Validating and Validated for the UserControl itself, but only once focus has
    ''' left every child. If Validating is cancelled, focus goes back to the active child and
    ''' Validated is not raised.
    ''' </summary>
    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.ContainsFocus Then
            Return
        End If

        MyBase.OnLeave(e)

        If Me.CausesValidation = True Then
            Dim args As New System.ComponentModel.CancelEventArgs
            MyBase.OnValidating(args)
            If args.Cancel = True AndAlso Me.ActiveControl IsNot Nothing Then
                Me.ActiveControl.Focus()
            Else
                MyBase.OnValidated(e)
            End If
        End If
    End Sub

    ' Function to hide any ID columns
    Public Sub HideIDs()
        ' Hides every column in every band whose caption ends in the two letters "ID" in any case.
        ' For example "AgencyID" is hidden and "Pallet ID" stays visible. Only the last two
        ' characters are compared, so any caption ending in those letters is hidden.
        Dim Band As Infragistics.Win.UltraWinGrid.UltraGridBand
        Dim Column As UltraGridColumn
        Dim strCaption As String

        For Each Band In UltraGrid1.DisplayLayout.Bands
            For Each Column In Band.Columns
                strCaption = Column.Header.Caption
                If UCase(Strings.Right(strCaption, 2)) = "ID" And _
                        UCase(strCaption) <> "PALLET ID" Then Column.Hidden = True
            Next Column
        Next Band
    End Sub

    ''' <summary>
    ''' Reads the named cell of the active row. The caller must pass a column key that exists in
    ''' that row's band, and a row must be active.
    ''' </summary>
    Public Function GetCellValue(ByVal strCellName As String) As Object
        GetCellValue = UltraGrid1.ActiveRow.Cells(strCellName).Value
    End Function

    ''' <summary>
    ''' Builds an OR list of keys from the rows that are not filtered out, walking from the row
    ''' GetRow(ChildRow.First) returns through its siblings. For example, keys 5 and 9 under
    ''' AgencyID give "(tblAgency.AgencyID = 5 OR tblAgency.AgencyID = 9)". It returns "" when the
    ''' key column is not supported, no row exists, or every row is filtered out.
    ''' </summary>
    Public Function Return_IDs() As String
        Dim lngID As Long
        Dim qryString As String = ""
        Dim strTabName As String = ""
        ' Only the AgencyID and DonorID key columns have a table name mapping. Any other key
        ' returns the empty string at once.
        If strColumnID <> "AgencyID" And strColumnID <> "DonorID" Then Return qryString

        If strColumnID = "AgencyID" Then strTabName = "tblAgency"
        If strColumnID = "DonorID" Then strTabName = "tblDonor"

        ' Uses the class field rowSelected1 as its cursor, so the last row visited remains stored
        ' there after the call.
        rowSelected1 = UltraGrid1.GetRow(ChildRow.First)
        If rowSelected1 Is Nothing Then Return qryString
        If Not rowSelected1.IsFilteredOut Then
            qryString = "(" & strTabName & "." & strColumnID & " = " & rowSelected1.Cells(strColumnID).Value
        End If
        ' Rows that are filtered out are skipped but still walked through, so the chain continues
        ' past them.
        Do While rowSelected1.HasNextSibling(True)
            rowSelected1 = rowSelected1.GetSibling(SiblingRow.Next, False)
            If Not rowSelected1.IsFilteredOut Then
                If qryString = "" Then
                    qryString = "(" & strTabName & "." & strColumnID & " = " & rowSelected1.Cells(strColumnID).Value
                Else
                    qryString = qryString & " OR " & strTabName & "." & strColumnID & " = " & rowSelected1.Cells(strColumnID).Value
                End If
            End If
        Loop
        ' The closing parenthesis is added only when at least one key opened the list, so an
        ' all-filtered grid still returns "".
        If qryString <> "" Then
            qryString = qryString & ")"
        End If
        Return qryString
    End Function

    Public Sub Refresh_Grid()
        UltraGrid1.Refresh()
    End Sub

    ''' <summary>
    ''' Gives the grid focus first so the selection is shown as active, then adds every row to the
    ''' selection, as Ctrl+A does.
    ''' </summary>
    Public Sub SelectAll()
        UltraGrid1.Focus()
        UltraGrid1.Selected.Rows.AddRange(UltraGrid1.Rows.All)
    End Sub

    ''' <summary>
    ''' pDataSet and bindingSource1 are replaced on every load and disposed by Terminate. The grid
    ''' is always bound through the binding source, never directly to the DataSet.
    ''' </summary>
    Dim pDataSet As DataSet
    Dim bindingSource1 As BindingSource
    Dim gFoodBankDataTable As DataTable
    Dim gfbRow As DataRow

    Dim strSQLQuery As String
    Dim ADODB1 As ADODB.Recordset
    ''' <summary>
    ''' Created only on the first load, with the grid name current at that time. Later loads with a
    ''' different strGridName keep the first object.
    ''' </summary>
    Dim objRowSearch As clsExtendedMatching
    'clsExtendedMatching object to handle searching for rows

    Dim strSearch As String
    Dim strSQL As String
    Dim lngCurrentID As Integer
    Dim rowSelected1 As UltraGridRow

    Dim myDataSet As DataSet
    Dim rstSearch As Recordset
    Private Const OBJNAME As String = "TALNORELDataServer"
    Dim conMain As ADODB.Connection
    Dim conData As ADODB.Connection
    Dim rstData As Recordset
    Dim DataTable As DataTable

    Dim gstrSQL As String
    Dim gstrServerType As String

    Dim gstrConnectData As String
    Dim gstrConnectClient As String
    Dim gstrConnectRPT As String
    Dim gstrReportPath As String
    Dim gstrEXEPath As String
    Dim gstrCurrentMMR As String
    Dim gstrProvider As String

    ''' <summary>
    ''' gobjDataServer and gobjSYSServer are created by InitServers. InitializeDataGridView, the
    ''' context menu and Check_Security2 all use them, so InitServers must run first.
    ''' </summary>
    Dim gobjDataServer As clsDataServer
    Dim gobjSYSServer As clsSYSServer

    ''' <summary>
    ''' A new ToolTip is assigned on every InitializeLayout. The timer delays showing it until the
    ''' pointer has rested on a cell for 400 ms.
    ''' </summary>
    Dim tooltip As System.Windows.Forms.ToolTip
    Dim timer As New System.Windows.Forms.Timer()

    ''' <summary>
    ''' Holds the text of the last hovered cell that had a value. OnTimerTick shows it.
    ''' </summary>
    Dim msg As String
    'date or text message to be displayed as tooltip

    Dim rowSelected As UltraGridRow

    Private SQLConnection() As ADODB.Connection
    ''' <summary>
    ''' Built by the report and fee menu actions before they raise events, and reset to "" by Clear
    ''' Filters.
    ''' </summary>
    Dim CompletefilterString As String
    Dim ReportName As String
    Dim CompletesortString As String


    ''' <summary>
    ''' Creates each server object only when it is missing, so repeated calls reuse the same objects
    ''' and keep their connections.
    ''' </summary>
    Sub InitServers()
        If gobjSYSServer Is Nothing Then
            gobjSYSServer = New clsSYSServer
        End If

        If gobjDataServer Is Nothing Then
            gobjDataServer = New clsDataServer
        End If
    End Sub
    ''' <summary>
    ''' Errors are resumed silently until the grid is bound and the row search exists. After that,
    ''' any error shows a message box and leaves the sub. If OpenCon_Data returns False, only the
    ''' final refresh and focus run.
    ''' </summary>
    Sub InitializeDataGridView(ByVal strSQLQuery As String)
        On Error Resume Next

        ' The SYS connection is opened before its Connect_String is assigned, in that order.
        gobjSYSServer.OpenCon_SYS()
        gobjSYSServer.Connect_String = gstrConnectSYS
        gobjDataServer.passConnectionStr = strConnectionStr

        If gobjDataServer.OpenCon_Data() Then
            UltraGrid1.Refresh()

            ' get the food bank settings record
            strSQL = "SELECT * FROM tblFoodBank"
            ' Only the first tblFoodBank row is kept, as gfbRow. The context menu later reads its
            ' CreditApplyPrompt field. An empty table makes Rows(0) fail, and that error is
            ' resumed.
            gFoodBankDataTable = gobjDataServer.GetDataTable(strSQL)
            gfbRow = gFoodBankDataTable.Rows(0)

            'Get the grid data from the server
            If pDataSet Is Nothing Then pDataSet = New DataSet()

            ' Replaces the DataSet created on the line above with the one the data server returns
            ' for this query and grid name.
            pDataSet = gobjDataServer.GetDataADODB(strSQLQuery, strGridName)

            'must try dispose!
            bindingSource1.Dispose()
            ' The old binding source is always discarded and a new one built, so the grid never
            ' keeps a source bound to the previous DataSet.
            bindingSource1 = Nothing

            'bind DataGridView to DataSource
            If bindingSource1 Is Nothing Then
                bindingSource1 = New BindingSource()

            End If
            ' The whole DataSet is the source, so the grid shows its tables and any relations
            ' between them as bands.
            bindingSource1.DataSource = pDataSet

            'force processing of Windows message queue (free CPU processing) before next call
            Application.DoEvents()


            ' Clearing DataSource first forces a full rebind. Assigning the binding source makes
            ' the grid raise InitializeLayout, where the saved layout, formats and first-row
            ' selection are applied.
            UltraGrid1.DataSource = Nothing
            UltraGrid1.DataSource = bindingSource1

            ' intialize row searching
            If objRowSearch Is Nothing Then
                objRowSearch = New clsExtendedMatching(strGridName)
            End If


            ' From here on, errors jump to Err_Executed instead of being ignored.
            On Error GoTo Err_Executed

            ' Counted after binding, so any filters restored from the saved layout are already
            ' applied to the count sent to the host.
            intRecordCount = UltraGrid1.Rows.FilteredInRowCount

            'Call sendRecordCount to send Record Count over to host form
            RaiseEvent SendRecordCount(intRecordCount)

            ' For the "Replenish" grid, sets ExtraColumn True on each row whose Selected value is
            ' "Y" and False on the others, walking sibling by sibling. The bound data must contain
            ' both columns.
            If strGridName = "Replenish" Then
                UltraGrid1.Refresh()

                rowSelected = UltraGrid1.GetRow(ChildRow.First)
                Do
                    rowSelected.Cells("ExtraColumn").Value = False
                    If rowSelected.Cells("Selected").Value = "Y" Then
                        rowSelected.Cells("ExtraColumn").Value = True
                    End If
                    If rowSelected.HasNextSibling() = False Then
                        Exit Do
                    Else
                        rowSelected = rowSelected.GetSibling(SiblingRow.Next, False)
                    End If
                Loop
            End If

        End If

        ' Runs whether or not the data connection opened, so the grid always takes focus at the
        ' end.
        UltraGrid1.Refresh()
        UltraGrid1.Focus()

        Exit Sub

' Shows the error number and description. The sub then ends, so the Replenish marking stops at the
' failing row.
Err_Executed:
        MsgBox(Err.Number & " ' " & Err.Description)
        On Error Resume Next

    End Sub
    ''' <summary>
    ''' Another loader that tears down and rebuilds everything on every call: SYS server, data
    ''' server, DataSet, binding source and row search. Unlike InitializeDataGridView it calls
    ''' ResetBindings and does not raise SendRecordCount. Errors are resumed throughout.
    ''' </summary>
    Sub InitializeDataGridViewBak(ByVal strSQLQuery As String)
        On Error Resume Next
        'must always dispose and creat new objects or may reuse same conversation id and cause problems
        If Not (IsNothing(pDataSet)) Then
            ' Teardown runs only when a DataSet exists from an earlier load, and always in this
            ' order: SYS server, DataSet, binding source, row search.
            gobjSYSServer.Terminate()
            pDataSet.Dispose()
            bindingSource1.Dispose()
            objRowSearch.Terminate()
        End If

        gobjSYSServer = New clsSYSServer
        gobjSYSServer.OpenCon_SYS()
        gobjSYSServer.Connect_String = gstrConnectSYS
        gobjDataServer = New clsDataServer
        gobjDataServer.passConnectionStr = strConnectionStr

        If gobjDataServer.OpenCon_Data() Then
            UltraGrid1.Refresh()

            ' get the food bank settings record
            strSQL = "SELECT * FROM tblFoodBank"
            gFoodBankDataTable = gobjDataServer.GetDataTable(strSQL)
            gfbRow = gFoodBankDataTable.Rows(0)

            'Get the grid data from the server
            pDataSet = New DataSet()
            pDataSet = gobjDataServer.GetDataADODB(strSQLQuery, strGridName)

            bindingSource1 = New BindingSource()
            bindingSource1.DataSource = pDataSet
            ' Tells bound consumers that the schema may have changed as well as the values.
            bindingSource1.ResetBindings(True)

            'force processing of Windows message queue (free CPU processing) before next call
            Application.DoEvents()

            UltraGrid1.DataSource = Nothing
            UltraGrid1.DataSource = bindingSource1

            ' Created again on every call here, so it always uses the current grid name.
            objRowSearch = New clsExtendedMatching(strGridName)

            ' get record count
            intRecordCount = UltraGrid1.Rows.FilteredInRowCount

            If strGridName = "Replenish" Then
                UltraGrid1.Refresh()

                rowSelected = UltraGrid1.GetRow(ChildRow.First)
                Do
                    rowSelected.Cells("ExtraColumn").Value = False
                    If rowSelected.Cells("Selected").Value = "Y" Then
                        rowSelected.Cells("ExtraColumn").Value = True
                    End If
                    If rowSelected.HasNextSibling() = False Then
                        Exit Do
                    Else
                        rowSelected = rowSelected.GetSibling(SiblingRow.Next, False)
                    End If
                Loop
            End If
        End If

        UltraGrid1.Refresh()
        UltraGrid1.Focus()

    End Sub


    ''' <summary>
    ''' Writes the text to the path with a StreamWriter, which creates or overwrites the file. It
    ''' returns True only if the write and close both succeed; any exception makes it return False.
    ''' </summary>
    Function SaveTextToFile(ByVal strData As String, ByVal FullPath As String, Optional ByVal ErrInfo As String = "") As Boolean
        Dim objWriter As StreamWriter
        SaveTextToFile = False
        Try
            objWriter = New StreamWriter(FullPath)
            objWriter.Write(strData)
            objWriter.Close()
            SaveTextToFile = True
        Catch Ex As Exception
            ErrInfo = Ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Loads top-level agencies (ParentAgencyID = 0) into a "Parent" table and the rest into a
    ''' "Child" table on one SqlClient connection. It then relates them by AgencyID to
    ''' ParentAgencyID under the name "Agencies". Relations.Add creates constraints by default, so a
    ''' child whose ParentAgencyID matches no top-level agency makes it throw.
    ''' </summary>
    Private Function GetData() As DataSet

        Dim strSelectAgencySQL As String = "SELECT * FROM tblAgency WHERE ParentAgencyID = 0"
        Dim strSelectChildrenSQL As String = "SELECT * FROM tblAgency WHERE ParentAgencyID <> 0"
        Dim dataAdapt As System.Data.SqlClient.SqlDataAdapter
        Dim dataCommand As System.Data.SqlClient.SqlCommand
        Dim dataConnection As System.Data.SqlClient.SqlConnection

        Dim dataSet As DataSet

        dataConnection = New System.Data.SqlClient.SqlConnection(strConnectionStr)

        dataConnection.Open()

        'Create a DataAdapter and fill the DataSet with the Agency records
        dataAdapt = New System.Data.SqlClient.SqlDataAdapter()
        dataCommand = New System.Data.SqlClient.SqlCommand(strSelectAgencySQL, dataConnection)
        dataAdapt.SelectCommand = dataCommand
        dataSet = New DataSet()
        dataAdapt.Fill(dataSet, "Parent")

        'Create a DataAdapter and fill the DataSet with the Children records
        dataAdapt = New System.Data.SqlClient.SqlDataAdapter()
        dataCommand = New System.Data.SqlClient.SqlCommand(strSelectChildrenSQL, dataConnection)
        dataAdapt.SelectCommand = dataCommand
        dataAdapt.Fill(dataSet, "Child")

        'Define the parent/child relationship
        dataSet.Relations.Add("Agencies", dataSet.Tables("Parent").Columns("AgencyID"), dataSet.Tables("Child").Columns("ParentAgencyID"))

        Return dataSet

    End Function

    ''' <summary>
    ''' Rebuilds the whole context menu each time it opens. It fixes the service string from report
    ''' counts, adds the fixed items, adds the database-defined items for the menu group, and for
    ''' mnuQuery menus adds the query items. Any error goes to the message box below.
    ''' </summary>
    Public Sub cms_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        On Error GoTo Err_Executed
        Dim oParent As System.Windows.Forms.Control = ContextMenuStrip1.SourceControl

        Dim strSQL As String
        Dim strSQL2 As String
        Dim dt4 As DataTable
        Dim dt5 As DataTable
        Dim dt6 As DataTable
        Dim dt7 As DataTable
        Dim row4 As DataRow
        Dim row5 As DataRow
        Dim row6 As DataRow
        Dim row7 As DataRow

        Dim tsMenuItem As ToolStripDropDownItem = CType(ContextMenuStrip1.OwnerItem, ToolStripDropDownItem)

        Dim dt As DataTable
        Dim rsTemp As ADODB.Recordset
        Dim row As DataRow
        Dim intRowCount As Integer
        Dim strMenuName As String
        Dim strSQL3 As String
        Dim intCounter As Integer
        Dim rsTemp2 As ADODB.Recordset
        Dim strTitle As String

        ' will be used to restrict option according to service allowed
        Dim strService As String = "Daldatec"

        ' The four report-group checks run in order and each non-zero count overwrites strService.
        ' For example, with both AP and GL reports the result is "General Ledger". The value stays
        ' at its default only when none of the four groups has reports.
        strSQL3 = "select COUNT(ReportID) as QTY from tblReport where ReportGroup='Pledge'"
        dt6 = gobjDataServer.GetDataTable(strSQL3)
        row6 = dt6.Rows(0)
        If row6("QTY") > 0 Then
            strService = "Donor Vantage"
        End If

        strSQL3 = "select COUNT(ReportID) as QTY from tblReport where ReportGroup='AP'"
        dt4 = gobjDataServer.GetDataTable(strSQL3)
        row4 = dt4.Rows(0)
        If row4("QTY") > 0 Then
            strService = "Accounts Payable"
        End If

        strSQL3 = "select COUNT(ReportID) as QTY from tblReport where ReportGroup='GL'"
        dt5 = gobjDataServer.GetDataTable(strSQL3)
        row5 = dt5.Rows(0)
        If row5("QTY") > 0 Then
            strService = "General Ledger"
        End If

        strSQL3 = "select COUNT(ReportID) as QTY from tblReport where ReportGroup='GM'"
        dt7 = gobjDataServer.GetDataTable(strSQL3)
        row7 = dt7.Rows(0)
        If row7("QTY") > 0 Then
            strService = "Grant Monitor"
        End If

        ' Items are cleared before rebuilding, so the index-based Tag assignments below start from
        ' 0.
        ContextMenuStrip1.Items.Clear()

        ' Neither branch has code, so the menu is built the same way whether or not SourceControl
        ' is set.
        If Not oParent Is Nothing Then ' Must be right-clicking from a Datagridview
        Else   ' invalid control
        End If

        strMenuName = strNameMenu

        ' A key column of AgencyID or DonorID replaces the host's menu name with the "Agency" or
        ' "Donor" group.
        If strColumnID = "AgencyID" Then
            strMenuName = "Agency"
        End If

        If strColumnID = "DonorID" Then
            strMenuName = "Donor"
        End If

        ' The fixed items always sit at indexes 0, 1 and 2. Their Tags "Copy", "GridDataToExcel"
        ' and "-SPACER-" are what ItemClicked checks.
        ContextMenuStrip1.Items.Add("Copy")
        ContextMenuStrip1.Items(0).Tag = "Copy"
        ContextMenuStrip1.Items.Add("Copy Grid Data to Excel")
        ContextMenuStrip1.Items(1).Tag = "GridDataToExcel"

        'add separator
        ContextMenuStrip1.Items.Add("-")
        ContextMenuStrip1.Items(2).Tag = "-SPACER-"

        'Add option to menu for each report
        strSQL = "SELECT tblRClickMenuGroup.RClickMenuGroupName, tblRClickMenuDet.Priority, " _
            & "tblRClickMenuDet.RClickMenuText, tblRClickMenuGroup.RClickMenuGroupID, " _
            & " tblRClickMenuDet.RClickMenuTag FROM tblRClickMenuDet INNER JOIN " _
            & " tblRClickMenuGroup ON tblRClickMenuDet.RClickMenuGroupID = tblRClickMenuGroup.RClickMenuGroupID " _
            & " WHERE (tblRClickMenuGroup.RClickMenuGroupName = '" & Replace(strMenuName, "'", "''") & "') " _
            & " ORDER BY tblRClickMenuDet.Priority "
        ' Single quotes in the group name are doubled before being placed in the SQL, and items
        ' arrive ordered by Priority.
        dt = gobjDataServer.GetDataTable(strSQL)
        Dim strReportText As String = ""
        Dim strReportTag As String = ""
        ' intCounter holds the index of the next item to be added, because each Tag is set by
        ' position. It must be increased after every Add.
        intCounter = ContextMenuStrip1.Items.Count

        For Each row In dt.Rows


            strReportText = row("RClickMenuText")
            strReportTag = row("RClickMenuTag")

            ContextMenuStrip1.Items.Add(strReportText)
            ContextMenuStrip1.Items(intCounter).Tag = strReportTag

            ' The Order1 rules apply only while strService keeps its default value. Order1Confirm
            ' is disabled when the user lacks "mnuActionsOPConfirm" (checked without a message).
            ' Order1ApplyCredits is shown only when the food bank row's CreditApplyPrompt is not
            ' "0".
            If strService = "Daldatec" Then
                If strReportTag = "Order1Confirm" And Check_Security2("mnuActionsOPConfirm", False) = False Then
                    ContextMenuStrip1.Items(intCounter).Enabled = False
                End If

                If strReportTag = "Order1ApplyCredits" And gfbRow("CreditApplyPrompt") <> "0" Then

                    ContextMenuStrip1.Items(intCounter).Enabled = True
                    ContextMenuStrip1.Items(intCounter).Visible = True

                ElseIf strReportTag = "Order1ApplyCredits" Then
                    ContextMenuStrip1.Items(intCounter).Visible = False
                End If
            End If


            intCounter += 1
        Next row

        ' For a menu name such as "mnuQuery42", adds " &Edit Columns" tagged with the full name
        ' and looks up UserQueryID 42. A non-numeric remainder makes CLng fail and goes to the
        ' error handler.
        If strNameMenu.Contains("mnuQuery") Then
            If strNameMenu.Substring(0, 8) = "mnuQuery" Then
                ContextMenuStrip1.Items.Add(" &Edit Columns")
                ContextMenuStrip1.Items(intCounter).Tag = strNameMenu
                strSQL2 = "SELECT tblUserQuery.UserQueryID, tblQueryTemplate.QueryTemplateID, " _
                     & "tblQueryTemplate.QueryDisplayName " _
                     & "FROM tblUserQuery INNER JOIN tblQueryTemplate ON " _
                     & "tblUserQuery.QueryTemplateID = tblQueryTemplate.QueryTemplateID " _
                     & "WHERE     tblUserQuery.UserQueryID = " & CLng(strNameMenu.Substring(8))
                intCounter = intCounter + 1
                Dim dt2 As DataTable = gobjDataServer.GetDataTable(strSQL2)
                For Each row2 As Object In dt2.Rows
                    ' The membership fee item appears only when the user query's template display
                    ' name is exactly "Agency Membership Fee". Its tag is handled separately in
                    ' ItemClicked.
                    If row2("QueryDisplayName") = "Agency Membership Fee" Then  ' adding new membership fee feature 
                        ContextMenuStrip1.Items.Add(" Apply &Membership Fee")
                        ContextMenuStrip1.Items(intCounter).Tag = "mnuQueryAgencyMembershipFee"

                    End If
                Next row2
            End If
        End If
        e.Cancel = False

        Exit Sub

Err_Executed:

        ' This error number gets its own warning. Every other error shows its number and
        ' description.
        If Err.Number = -2147217865 Then
            MsgBox("Right click Menu not loaded!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
        Else
            MsgBox(Err.Number & " ' " & Err.Description)
        End If
    End Sub

    ''' <summary>
    ''' Saves the layout after each column move to the same file InitializeLayout loads. For
    ''' example, folder "Layouts", caption "Orders" and query 7 give "Layouts\Orders7.ugd". Errors
    ''' such as a missing folder are ignored.
    ''' </summary>
    Private Sub UltraGrid1_AfterColPosChanged(ByVal sender As Object, ByVal e As AfterColPosChangedEventArgs) Handles UltraGrid1.AfterColPosChanged
        On Error Resume Next
        UltraGrid1.DisplayLayout.Save(strFilesPath & "\" & strGridCaption & lngCurrentSQL & ".ugd")
    End Sub

    ''' <summary>
    ''' The inner loop body runs only for columns with at least one filter condition, so only those
    ''' headers are highlighted. The layout is then saved, the count recomputed and sent to the
    ''' host.
    ''' </summary>
    Private Sub UltraGrid1_AfterRowFilterChanged(ByVal sender As Object, ByVal e As AfterRowFilterChangedEventArgs) Handles UltraGrid1.AfterRowFilterChanged
        On Error Resume Next
        Dim objDispLayout As UltraGridLayout = UltraGrid1.DisplayLayout

        For Each objBand As UltraGridBand In UltraGrid1.DisplayLayout.Bands
            For Each objFilter As ColumnFilter In objBand.ColumnFilters
                For Each objFilterCondition As FilterCondition In objFilter.FilterConditions
                    ' highlight the header of each filtered column
                    objFilter.Column.Header.Appearance.BackColor = System.Drawing.SystemColors.MenuHighlight
                Next objFilterCondition
            Next objFilter
        Next objBand

        UltraGrid1.DisplayLayout.Save(strFilesPath & "\" & strGridCaption & lngCurrentSQL & ".ugd")
        intRecordCount = UltraGrid1.Rows.FilteredInRowCount
        RaiseEvent SendRecordCount(intRecordCount)

    End Sub

    ''' <summary>
    ''' Persists sort changes to the layout file so the same sort comes back on the next load.
    ''' </summary>
    Private Sub UltraGrid1_AfterSortChange(ByVal sender As Object, ByVal e As BandEventArgs) Handles UltraGrid1.AfterSortChange
        On Error Resume Next
        UltraGrid1.DisplayLayout.Save(strFilesPath & "\" & strGridCaption & lngCurrentSQL & ".ugd")
    End Sub

    ''' <summary>
    ''' Undoes the yellow or highlighted colours that search and AfterRowActivate put on the row
    ''' before another row becomes active.
    ''' </summary>
    Private Sub UltraGrid1_BeforeRowDeactivate(ByVal sender As Object, ByVal e As CancelEventArgs) Handles UltraGrid1.BeforeRowDeactivate

        On Error Resume Next
        UltraGrid1.DisplayLayout.Override.ActiveRowAppearance.ForeColor = System.Drawing.Color.Black
        UltraGrid1.ActiveRow.Appearance.BackColor = System.Drawing.Color.Empty
        UltraGrid1.ActiveRow.RowSelectorAppearance.BackColor = System.Drawing.Color.Empty
        UltraGrid1.ActiveRow.Appearance.ForeColor = System.Drawing.Color.Black

    End Sub

    ''' <summary>
    ''' Group-by rows are skipped. For data rows, the key from strColumnID and the band index are
    ''' sent to the host. A key column missing from the row's band raises ArgumentException, which
    ''' shows the message below.
    ''' </summary>
    Private Sub UltraGrid1_DoubleClickRow(ByVal sender As Object, ByVal e As DoubleClickRowEventArgs) Handles UltraGrid1.DoubleClickRow
        Try
            UltraGrid1.DisplayLayout.Override.ActiveRowAppearance.BackColor = System.Drawing.Color.Empty
            UltraGrid1.DisplayLayout.Override.ActiveRowAppearance.ForeColor = System.Drawing.Color.Empty
            UltraGrid1.ActiveRow.RowSelectorAppearance.BackColor = System.Drawing.SystemColors.MenuHighlight
            UltraGrid1.ActiveRow.RowSelectorAppearance.BackColor = System.Drawing.Color.Empty

            If UltraGrid1.ActiveRow.IsGroupByRow Then
                Exit Sub
            End If

            intPassingID = UltraGrid1.ActiveRow.Cells(strColumnID).Value

            lngBandIndex = UltraGrid1.ActiveRow.Band.Index
            ' The row's band index is sent with the key, so the host can tell parent rows from
            ' child rows.
            RaiseEvent SendIGridID(intPassingID, strGridName, lngCurrentSQL, lngBandIndex)
            UltraGrid1.Focus()
        Catch objException As ArgumentException
            MsgBox("This row does not activate any forms!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on each bind. It loads the saved layout first, then applies the overrides below, so
    ''' these settings win over anything restored from the file. It then hides ID columns, formats
    ''' columns and selects the first row.
    ''' </summary>
    Private Sub UltraGrid1_InitializeLayout(ByVal sender As Object, ByVal e As InitializeLayoutEventArgs) Handles UltraGrid1.InitializeLayout
        'Assign cms_Opening to the ContextMenu's Opening event

        AddHandler Me.ContextMenuStrip1.Opening, AddressOf cms_Opening

        'Attempt to load Column Settings (Column Order/Width)
        If System.IO.File.Exists(strFilesPath & "\" & strGridCaption & lngCurrentSQL & ".ugd") Then
            ' Loaded only when a file exists for this caption and query number. Otherwise the grid
            ' keeps its default layout.
            UltraGrid1.DisplayLayout.Load(strFilesPath & "\" & strGridCaption & lngCurrentSQL & ".ugd")
        End If

        ' Raises the designer's limit of one scroll region to allow split views.
        UltraGrid1.DisplayLayout.MaxColScrollRegions = 5
        UltraGrid1.DisplayLayout.MaxRowScrollRegions = 10

        With e.Layout.Override
            .AllowDelete = DefaultableBoolean.False                      'don't want the user to delete rows from here
            .GroupByColumnHeaderAppearance.FontData.SizeInPoints = 7
            .RowAppearance.FontData.SizeInPoints = 10
            .HeaderAppearance.FontData.SizeInPoints = 10
            .TipStyleCell = Infragistics.Win.UltraWinGrid.TipStyle.Hide
            Me.UltraGrid1.UpdateMode = UpdateMode.OnCellChangeOrLostFocus
            .ExpansionIndicator = ShowExpansionIndicator.CheckOnExpand

            'Filtering
            .AllowRowFiltering = DefaultableBoolean.True
            ' Filters apply to every row in a band rather than to each row collection separately.
            .RowFilterMode = RowFilterMode.AllRowsInBand
            .FilterComparisonType = FilterComparisonType.Default
            .FilterOperandStyle = FilterOperandStyle.Combo

            ' Users cannot edit cells. Together with AllowDelete False, this keeps the grid
            ' read-only for the user.
            .AllowUpdate = DefaultableBoolean.False
            .AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free
            ' Replaces the designer's CellSelect so a click selects the whole row, which Copy and
            ' the row-based actions expect.
            .CellClickAction = CellClickAction.RowSelect
            .HeaderClickAction = HeaderClickAction.SortMulti
            .AllowColSizing = AllowColSizing.Free
            .RowSelectors = DefaultableBoolean.True
            .RowAppearance.TextTrimming = CType(8, TextTrimming)
            ' Extended selection allows several rows to be selected with Shift and Ctrl, which the
            ' Copy item relies on.
            .SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended
            'this part is for edit Option
            If strNameMenu = "Inquiry2" Then
                .RowAppearance.BackColor = Color.Yellow
            End If
        End With

        ' HideIDs and SetFormat run after the layout is loaded, so their hiding and formats apply
        ' even to columns the saved layout showed.
        HideIDs()

        'Set Column Formats
        SetFormat()

        'select first row (if one was returned)
        UltraGrid1.ActiveRow = UltraGrid1.GetRow(ChildRow.First)
        ' Only a row that exists is marked selected, so an empty result leaves no selection.
        If UltraGrid1.ActiveRow IsNot Nothing Then
            UltraGrid1.ActiveRow.Selected = True
        End If

        ' The button keeps its designer place, 7 pixels below the control's top edge, wherever the
        ' host placed the control.
        cmdAction.Top = 7
        ' Keeps the button 10 pixels from the right edge. At the designer width, 741 - 81 - 10 =
        ' 650, which matches its designer X position.
        cmdAction.Left = Me.Width - cmdAction.Width - 10

        tooltip = New System.Windows.Forms.ToolTip
        UltraGrid1.DisplayLayout.Override.TipStyleCell = Infragistics.Win.UltraWinGrid.TipStyle.Hide
        ' The timer delays the tooltip by 400 ms. This runs on each InitializeLayout, and
        ' AddHandler attaches OnTimerTick each time.
        timer.Interval = 400
        AddHandler timer.Tick, AddressOf OnTimerTick
        msg = String.Empty

    End Sub

    ''' <summary>
    ''' Applies formats by caption and data type. Decimal columns get currency; DateTime columns
    ''' with "DATE" in the caption get MM/dd/yyyy; the four listed captions and any caption ending
    ''' in "TIME" get full date and time. Later rules overwrite earlier ones, so a DateTime
    ''' "EnteredDate" ends with the time format.
    ''' </summary>
    Private Sub SetFormat()

        On Error Resume Next
        Dim Band As Infragistics.Win.UltraWinGrid.UltraGridBand
        Dim Column As UltraGridColumn
        Dim strCaption As String

        For Each Band In UltraGrid1.DisplayLayout.Bands
            For Each Column In Band.Columns
                strCaption = Column.Header.Caption


                ' Both branches turn multi-line off, so every cell shows on one line.
                If InStr(UCase(strCaption), "NAME") Or InStr(UCase(strCaption), "COMMENTS") Or InStr(UCase(strCaption), "COMMENT") Then
                    Column.CellMultiLine = Infragistics.Win.DefaultableBoolean.[False]
                Else
                    Column.CellMultiLine = Infragistics.Win.DefaultableBoolean.[False]
                End If

                If Column.DataType.ToString = "System.Decimal" Then Column.Format = "c"
                If InStr(UCase(strCaption), "DATE") And Column.DataType.ToString = "System.DateTime" Then Column.Format = "MM/dd/yyyy"

                If strCaption = "Deliver/Pick Up Date" Or strCaption = "EnteredDate" Or strCaption = "ChangeDate" Or strCaption = "AuditDate" Then
                    Column.Format = "MM/dd/yyyy hh:mm:ss tt"
                End If

                If UCase(Strings.Right(strCaption, 4)) = "TIME" Then
                    Column.Format = "MM/dd/yyyy hh:mm:ss tt"
                End If
            Next Column

        Next Band


    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's Tag. With an active row it handles report, fee, copy and
    ''' Excel tags itself and passes any other tag to the host. With no active row, every tag goes
    ''' to the host with ID 0.
    ''' </summary>
    Private Sub ContextMenuStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        If Not UltraGrid1.ActiveRow Is Nothing Then
            If UltraGrid1.ActiveRow.IsGroupByRow Then
                MsgBox("Operation not allowed on groups!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            ' Report tags have the form "PrintReports" plus a RClickMenuDetID. For example
            ' "PrintReports17" yields 17 from character 13 on.
            If Mid(e.ClickedItem.Tag, 1, 12) = "PrintReports" Then

                If Not UltraGrid1.Rows.IsGroupByRows Then ' possibility of working on groupby
                    Dim strSQL As String
                    Dim dt2 As DataTable
                    Dim row2 As DataRow
                    Dim lngMenuDetID As Integer
                    Dim strFromTable As String
                    Dim strQuery As String

                    System.Windows.Forms.Cursor.Current = Cursors.Default

                    lngMenuDetID = Mid(e.ClickedItem.Tag, 13, Len(e.ClickedItem.Tag) - 12)

                    ' The menu detail row gives the table name used in the filter and the report
                    ' name passed to the host.
                    strSQL = "SELECT RClickMenuDetID, ReportName, FromTable FROM tblRClickMenuDet WHERE tblRClickMenuDet.RClickMenuDetID = " & lngMenuDetID
                    dt2 = gobjDataServer.GetDataTable(strSQL)
                    row2 = dt2.Rows(0)

                    strFromTable = row2("FromTable")
                    ReportName = row2("ReportName")
                    CompletefilterString = " ("
                    intRecordCount = UltraGrid1.Rows.FilteredInRowCount
                    Dim Row As UltraGridRow()

                    'If there are no records selected exit
                    Row = UltraGrid1.Rows.GetFilteredInNonGroupByRows()

                    ' Counts filtered-in rows, not selected ones, so the report covers every row
                    ' left by the filters. The count must be 1 to 200.
                    If intRecordCount = 0 Then
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                        MsgBox("No records selected cannot process reports!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                        Exit Sub
                    ElseIf intRecordCount > 200 Then
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                        MsgBox("Cannot process more than 200 records at a time!" & vbCrLf & vbCrLf & "Please unselect " & intRecordCount - 200 & " records", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                        Exit Sub
                    Else
                        ' Each row adds "{Table.Key} = value OR ". Removing 4 characters drops the
                        ' last " OR ". For example, keys 5 and 8 give " ({tblOrder.OrderID} = 5 OR
                        ' {tblOrder.OrderID} = 8) ".
                        For x As Integer = 0 To intRecordCount - 1
                            'Add the record ID to the completeFilterstring
                            CompletefilterString = CompletefilterString & "{" & strFromTable & "." & strColumnID & "} = " & Row(x).Cells(strColumnID).Value & " OR "

                        Next
                        'Format CompletefilterString excluding last OR and append ")"
                        CompletefilterString = Mid(CompletefilterString, 1, Len(CompletefilterString) - 4)
                        CompletefilterString = CompletefilterString & ") "

                        'send the filterstring and Report name
                        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                        ' The wait cursor is set just before raising the event, so it shows while
                        ' the host runs the report.
                        RaiseEvent RClickReport(CompletefilterString, ReportName)
                        Exit Sub

                    End If
                Else
                    MsgBox("Operation not allowed on groups, use filters!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                    Exit Sub
                End If
                ' adding query option for applying agency membership fee
            ElseIf e.ClickedItem.Tag = "mnuQueryAgencyMembershipFee" Then
                ' Uses every filtered-in row as the set of agencies, regardless of which rows are
                ' selected.
                intRecordCount = UltraGrid1.Rows.FilteredInRowCount
                'If there are no agencies selected exit
                If intRecordCount = 0 Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MsgBox("No Agencies selected cannot apply fees!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                    Exit Sub
                End If

                'acquire column key field dynamically
                If Not UltraGrid1.Rows.IsGroupByRows Then ' possibility of working on groupby
                    ' Overwrites the host's key column for good. Later double-clicks, menus and
                    ' Return_IDs will read AgencyID.
                    strColumnID = "AgencyID"
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    CompletefilterString = " ("
                    intRecordCount = UltraGrid1.Rows.FilteredInRowCount
                    Dim Row As UltraGridRow()

                    'If there are no agencies selected exit
                    Row = UltraGrid1.Rows.GetFilteredInNonGroupByRows()

                    If intRecordCount = 0 Then
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                        MsgBox("No Agencies selected cannot apply fees!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                        Exit Sub
                    Else
                        For x As Integer = 0 To intRecordCount - 1
                            'append the AgencyID to the completeFilterstring

                            CompletefilterString = CompletefilterString & "tblAgency." & strColumnID & " = " & Row(x).Cells(strColumnID).Value & " OR "

                        Next
                        'Format CompletefilterString excluding last OR and append ")"
                        CompletefilterString = Mid(CompletefilterString, 1, Len(CompletefilterString) - 4)
                        ' For example, agencies 3 and 4 give " (tblAgency.AgencyID = 3 OR
                        ' tblAgency.AgencyID = 4) " once the last " OR " is removed.
                        CompletefilterString = CompletefilterString & ") "

                        'send the filterstring
                        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                        RaiseEvent ApplySpecialFee(CompletefilterString)
                        Exit Sub
                    End If
                Else
                    MsgBox("Operation not allowed on groups, use filters!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                    Exit Sub
                End If
            Else
                Select Case e.ClickedItem.Tag
                    Case "Copy"
                        Dim Str As String
                        Dim Row As UltraGridRow, Col As UltraGridColumn

                        ' Errors in the copy, such as no selected rows, are ignored and the
                        ' clipboard may stay empty.
                        On Error Resume Next

                        System.Windows.Forms.Cursor.Current = Cursors.Default
                        Str = ""
                        ' Builds tab-separated text: one header line of the visible captions of
                        ' the first selected row's band, then one line per selected row with each
                        ' visible cell's text including mask literals. Every field ends with a
                        ' tab, so captions Name and City give "Name<Tab>City<Tab>" on the first
                        ' line.
                        System.Windows.Forms.Clipboard.Clear()
                        For Each Col In UltraGrid1.Selected.Rows(0).Band.Columns
                            If Not UltraGrid1.Selected.Rows(0).Band.Columns(Col.Index).Hidden Then
                                Str = Str & UltraGrid1.Selected.Rows(0).Band.Columns(Col.Index).Header.Caption & vbTab
                            End If
                        Next
                        Str = Str & vbCrLf
                        For Each Row In UltraGrid1.Selected.Rows
                            For Each Col In UltraGrid1.Selected.Rows(0).Band.Columns
                                If Not UltraGrid1.Selected.Rows(0).Band.Columns(Col.Index).Hidden Then
                                    Str = Str & Row.Cells(Col.Index).GetText(Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiteralsWithPadding) & vbTab
                                End If
                            Next
                            Str = Str & vbCrLf
                        Next
                        System.Windows.Forms.Clipboard.SetText(Str)
                        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    Case "GridDataToExcel"
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                        ' The default cursor is set before the export and the wait cursor after,
                        ' as in the Copy case.
                        Grid_Excel()
                        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    Case "-SPACER-"
                        Exit Sub
                    Case Else
                        ' Query tags such as the Edit Columns item are sent with ID 0. Every other
                        ' database tag is sent with the active row's key value.
                        If Mid(e.ClickedItem.Tag, 1, 8) = "mnuQuery" Then 'edit query letter template
                            RaiseEvent RClickMenu(e.ClickedItem.Tag, 0)
                        Else
                            RaiseEvent RClickMenu(e.ClickedItem.Tag, UltraGrid1.ActiveRow.Cells(strColumnID).Value)
                        End If
                End Select
            End If

        Else
            ' Both cases raise the same event with ID 0.
            Select Case e.ClickedItem.Tag
                Case "ShowComplete"
                    RaiseEvent RClickMenu(e.ClickedItem.Tag, 0)
                Case Else
                    RaiseEvent RClickMenu(e.ClickedItem.Tag, 0)

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+A selects all rows, Shift+F10 records the active key, and Ctrl+F runs a text search.
    ''' Other Ctrl or Alt combinations stop there. Enter acts as a double-click, and any remaining
    ''' key goes to the incremental row search.
    ''' </summary>
    Private Sub UltraGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UltraGrid1.KeyDown
        ' Static, so the previous search term survives between key presses. Repeating it continues
        ' after the current row instead of restarting.
        Static strLastSearchString As String
        Dim dblClickArgs As DoubleClickRowEventArgs
        On Error Resume Next
        If e.KeyCode = Keys.A And e.Control = True Then
            UltraGrid1.Selected.Rows.AddRange(UltraGrid1.Rows.All)
        End If

        If e.KeyCode = Keys.F10 And e.Shift = True Then
            intPassingID = UltraGrid1.ActiveRow.Cells(strColumnID).Value
            Exit Sub
        End If

        If e.KeyCode = Keys.F And e.Control = True Then

            ' The dialog is pre-filled with the last term. An empty answer, which Cancel also
            ' gives, ends the search.
            If e.Control Then strSearch = InputBox("Find What?", strGridName, strSearch)
            If strSearch = "" Then Exit Sub
            ' A new term restarts from the row GetRow(ChildRow.First) returns. The same term moves
            ' to the row after the active one, if there is one.
            If strSearch <> strLastSearchString Then
                rowSelected = UltraGrid1.GetRow(ChildRow.First)
            Else
                rowSelected = UltraGrid1.ActiveRow
                If rowSelected.HasNextSibling(True) = True Then
                    rowSelected = rowSelected.GetSibling(SiblingRow.Next, True)
                End If
            End If
            strLastSearchString = strSearch

            Dim lngReply As Long
            Do
                UltraGrid1.Focus()
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                System.Windows.Forms.Application.DoEvents()

                Do
                    'search each visible cell of the row for the text
                    Dim cell As UltraGridCell
                    ' Compares each visible, non-null cell as text, ignoring case. For example,
                    ' searching "oak" matches "Oakland". The first match ends the search.
                    For Each cell In rowSelected.Cells
                        If Not cell.Column.Hidden Then
                            If Not IsDBNull(cell.Value) Then
                                Dim strString As String = cell.Value
                                If InStr(1, LCase(strString), LCase(strSearch)) Then
                                    ' The match becomes the active row and is coloured yellow both
                                    ' on the row and in the active-row override.
                                    ' BeforeRowDeactivate removes this when another row is
                                    ' activated.
                                    UltraGrid1.ActiveRow = rowSelected
                                    UltraGrid1.ActiveRow.RowSelectorAppearance.BackColor = Color.Yellow
                                    UltraGrid1.ActiveRow.Appearance.BackColor = Color.Yellow
                                    UltraGrid1.ActiveRow.Appearance.ForeColor = Color.Black
                                    UltraGrid1.DisplayLayout.Override.ActiveRowAppearance.BackColor = Color.Yellow
                                    UltraGrid1.DisplayLayout.Override.ActiveRowAppearance.ForeColor = Color.Black

                                    System.Windows.Forms.Cursor.Current = Cursors.Default
                                    Exit Sub
                                End If
                            End If
                        End If
                    Next
                    ' At the last sibling, the user chooses whether to start again from the top.
                    If rowSelected.HasNextSibling(True) = False Then
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                        lngReply = MsgBox("Do you want to start from the top? ", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                        If lngReply = vbYes Then
                            rowSelected = UltraGrid1.GetRow(ChildRow.First)
                            Exit Do
                        Else
                            UltraGrid1.Focus()
                            Exit Do
                        End If
                    Else
                        rowSelected = rowSelected.GetSibling(SiblingRow.Next, True)

                        ' Under On Error Resume Next, a failed move to the next row ends the
                        ' search loop.
                        If Err.Number Then
                            Err.Clear()
                            Exit Do
                        End If
                    End If

                Loop

            Loop While lngReply = vbYes
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Else
            ' Other Ctrl or Alt combinations only refocus the grid and return, so they never reach
            ' Enter handling or the incremental search.
            If e.Control Or e.Alt Then
                UltraGrid1.Focus()
                Exit Sub
            End If
        End If

        ' Enter reuses the double-click handler with an argument of Nothing; that handler reads
        ' only the active row.
        If e.KeyCode = Keys.Enter Then
            UltraGrid1_DoubleClickRow(sender, dblClickArgs)
            Exit Sub
        End If

        ' Every key not handled above goes to the row search object, including keys pressed after
        ' a Ctrl+F search.
        objRowSearch.ProcessKeycode(e.KeyCode)

    End Sub

    Private Sub UltraGrid1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UltraGrid1.KeyPress
        On Error Resume Next

        ' Each typed character is passed with the grid and its name so the search object can move
        ' the active row. Errors, such as a missing search object, are ignored.
        objRowSearch.ProcessKeypress(UltraGrid1, e.KeyChar, strGridName)
    End Sub

    ''' <summary>
    ''' A right-click stores the active row's key in lngCurrentID. Group-by rows are skipped. Errors
    ''' such as no active row or a missing key column are swallowed.
    ''' </summary>
    Private Sub UltraGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UltraGrid1.MouseUp
        Dim myEx As Exception

        Try

            If e.Button = Windows.Forms.MouseButtons.Right Then
                If UltraGrid1.ActiveRow.IsGroupByRow Then Exit Sub
                lngCurrentID = UltraGrid1.ActiveRow.Cells(strColumnID).Value
            End If

        Catch myEx
        End Try
    End Sub


    ''' <summary>
    ''' Unbinds the grid before disposing the DataSet, then ends the row search and both servers and
    ''' drops every reference. The fields are Nothing afterwards, so a second call, or a call before
    ''' any load, fails.
    ''' </summary>
    Public Sub Terminate()

        'terminate the created objects

        bindingSource1.Dispose()
        bindingSource1 = Nothing
        UltraGrid1.DataSource = Nothing

        pDataSet.Dispose()
        pDataSet = Nothing

        objRowSearch.Terminate()

        gobjSYSServer.Terminate()
        gobjDataServer.Terminate()

        objRowSearch = Nothing

        gobjSYSServer = Nothing
        gobjDataServer = Nothing

        Finalize()
    End Sub

    ''' <summary>
    ''' Exports the whole grid to Build.xls in the files folder, replacing any earlier file. It then
    ''' starts Excel through late-bound COM, opens the file and shows it. The reference is dropped
    ''' without quitting, so Excel stays open.
    ''' </summary>
    Public Sub Grid_Excel()
        Dim Build As String
        Build = strFilesPath & "\Build.xls"
        UltraGridExcelExporter1.Export(UltraGrid1, Build)
        Dim App As Object = CreateObject("Excel.Application")
        App.Workbooks.open(strFilesPath & "\Build.xls")
        App.Visible = True
        App = Nothing
    End Sub
    ''' <summary>
    ''' Renames the exporter's "Sheet1" worksheet to the grid name before rows are written.
    ''' </summary>
    Private Sub UltraGridExcelExporter1_BeginExport(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.ExcelExport.BeginExportEventArgs) Handles UltraGridExcelExporter1.BeginExport
        Dim workbook1 As Infragistics.Excel.Workbook = e.Workbook
        Dim Worksheet As Infragistics.Excel.Worksheet = workbook1.Worksheets("Sheet1")
        Worksheet.Name = strGridName
    End Sub

    ''' <summary>
    ''' Asks procGetPermission whether the current user may use the menu. Any returned row means
    ''' permission. On refusal it can show a message and sets the wait cursor. Errors are resumed,
    ''' so a failed call leaves the table empty and returns False.
    ''' </summary>
    Function Check_Security2(ByVal strMenu As String, ByVal booDisplayMsg As Boolean) As Boolean
        On Error Resume Next
        Dim dt As New DataTable

        Check_Security2 = False
        ' Single quotes in the menu name are doubled and "]" in the user name is doubled inside
        ' brackets. For example, menu "mnuX" and user "clerk" give "EXEC procGetPermission 'mnuX',
        ' [clerk]".
        gobjSYSServer.GetDataTable_SYS("EXEC procGetPermission '" & Replace(strMenu, "'", "''") & "', [" & Replace(gstrUserName, "]", "]]") & "]", dt)
        If dt.Rows.Count = 0 Then
            If booDisplayMsg = True Then
                MsgBox("You do not have permission to access this function!")
            End If
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Exit Function
        End If

        Check_Security2 = True
    End Function

    'Sub to handle tooltip creation
    Private Overloads Sub OnTimerTick(ByVal sender As Object, ByVal e As EventArgs)
        ' Shows the stored text once the 400 ms delay has passed. Stopping the timer makes it fire
        ' only once per hover.
        tooltip.SetToolTip(UltraGrid1, msg)
        timer.Stop()
    End Sub


    'Sub to handle Mouse Hover Event
    Private Sub UltraGrid1_MouseEnterElement(ByVal sender As Object, ByVal e As UIElementEventArgs) Handles UltraGrid1.MouseEnterElement
        ' Only cell elements count. Entering a cell builds the message and restarts the timer, so
        ' moving across cells keeps delaying the tooltip until the pointer rests.
        Dim element As UIElement = e.Element
        If Not element.GetType().Equals(GetType(CellUIElement)) Then Exit Sub

        Dim cell As UltraGridCell = _
            DirectCast(element.GetContext(GetType(UltraGridCell)), UltraGridCell)
        If (Not cell Is Nothing) Then
            CreateToolTipMessage(cell)
            timer.Stop()
            timer.Start()

        End If
    End Sub


    'Sub to Handle Mouse leave event
    Private Sub UltraGrid1_MouseLeaveElement(ByVal sender As Object, ByVal e As UIElementEventArgs) Handles UltraGrid1.MouseLeaveElement
        ' Leaving a cell stops any pending tooltip and clears the tooltip text set on the grid.
        Dim element As UIElement = e.Element
        If Not element.GetType().Equals(GetType(CellUIElement)) Then Exit Sub

        timer.Stop()

        If Not (tooltip Is Nothing) Then
            tooltip.SetToolTip(UltraGrid1, String.Empty)
        End If
    End Sub

    'Function to retrieve row details for a cell and format the grid structure for the ToolTip display
    Private Sub CreateToolTipMessage(ByVal cell As UltraGridCell)
        ' The message is the cell's value in either band. A DBNull value leaves the previous
        ' message unchanged, so an empty cell can show an earlier cell's text.
        On Error Resume Next
        If cell.Band.Index = 0 Then
            Dim i As Integer = 0
            Dim grandChildRow As UltraGridRow = cell.Row.GetChild(ChildRow.First)
            While (Not grandChildRow Is Nothing)
                i += 1
                grandChildRow = grandChildRow.GetSibling(SiblingRow.Next)
            End While
            If Not IsDBNull(cell.Value) Then msg = cell.Value
        Else
            If Not IsDBNull(cell.Value) Then msg = cell.Value

        End If
    End Sub

    ''' <summary>
    ''' Colours the newly active row and the active-row override with the highlight colour and white
    ''' text, and records its band index for SendIGridID.
    ''' </summary>
    Private Sub UltraGrid1_AfterRowActivate(ByVal sender As Object, ByVal e As EventArgs) Handles UltraGrid1.AfterRowActivate
        On Error Resume Next
        UltraGrid1.DisplayLayout.Override.ActiveRowAppearance.BackColor = System.Drawing.SystemColors.MenuHighlight
        UltraGrid1.DisplayLayout.Override.ActiveRowAppearance.ForeColor = System.Drawing.Color.White

        UltraGrid1.ActiveRow.RowSelectorAppearance.BackColor = System.Drawing.SystemColors.MenuHighlight
        UltraGrid1.ActiveRow.Appearance.ForeColor = System.Drawing.Color.White
        UltraGrid1.ActiveRow.Appearance.BackColor = System.Drawing.SystemColors.MenuHighlight
        lngBandIndex = UltraGrid1.ActiveRow.Band.Index
    End Sub

    ''' <summary>
    ''' Clears every column filter and its header colour, then recounts and tells the host. It
    ''' resets the stored filter string and saves the layout so the cleared state is what loads next
    ''' time.
    ''' </summary>
    Private Sub cmdAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAction.Click
        ' Clear Filters button click event

        On Error Resume Next
        Dim objFilter As ColumnFilter

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        For Each objBand As UltraGridBand In UltraGrid1.DisplayLayout.Bands
            For Each objFilter In objBand.ColumnFilters
                objFilter.ClearFilterConditions()
                objFilter.Column.Header.Appearance.BackColor = Color.Empty
            Next objFilter
        Next objBand

        intRecordCount = UltraGrid1.Rows.FilteredInRowCount
        RaiseEvent SendRecordCount(intRecordCount)

        CompletefilterString = ""

        System.Windows.Forms.Cursor.Current = Cursors.Default

        UltraGrid1.DisplayLayout.Save(strFilesPath & "\" & strGridCaption & lngCurrentSQL & ".ugd")

    End Sub

    ''' <summary>
    ''' Repositions the Clear Filters button with the same formula as InitializeLayout, so it stays
    ''' at the top right after each resize.
    ''' </summary>
    Private Sub InteropUserControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        cmdAction.Top = 7
        cmdAction.Left = Me.Width - cmdAction.Width - 10

    End Sub


    ''' <summary>
    ''' Before a filter changes, resets the header colour of every column that currently has
    ''' conditions, so AfterRowFilterChanged highlights only the columns still filtered.
    ''' </summary>
    Private Sub UltraGrid1_BeforeRowFilterChanged(ByVal sender As Object, ByVal e As BeforeRowFilterChangedEventArgs) Handles UltraGrid1.BeforeRowFilterChanged
        On Error Resume Next
        Dim objDispLayout As UltraGridLayout = UltraGrid1.DisplayLayout

        For Each objBand As UltraGridBand In UltraGrid1.DisplayLayout.Bands
            For Each objFilter As ColumnFilter In objBand.ColumnFilters
                For Each objFilterCondition As FilterCondition In objFilter.FilterConditions
                    objFilter.Column.Header.Appearance.BackColor = System.Drawing.Color.Empty
                Next objFilterCondition
            Next objFilter
        Next objBand
    End Sub

End Class
