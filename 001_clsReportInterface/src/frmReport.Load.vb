Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports System
Imports System.ComponentModel
Imports System.Security.Permissions

Imports System.Data
Imports System.Data.SqlClient

Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class frmReport
    Inherits System.Windows.Forms.Form

    Private WithEvents m_NumberBox As TextBox

    ''' <summary>
    ''' Each read builds a fresh Report_Stuff from the private fields, so changing the returned
    ''' object alters nothing here until it is assigned back through the setter. AutoRun reports
    ''' booSpecificReport, which frmReport_Load recomputes from ReportID, so AutoRun is only
    ''' meaningful after the form has loaded.
    ''' </summary>
    Public Property Report_Info() As Report_Stuff
        Get
            Dim Info As New Report_Stuff
            Info.Application = strApplication
            Info.ReportName = strReportName
            Info.Copies = intCopies
            Info.OutputType = strOutputType
            Info.OutputDestination = strOutputDestination
            Info.ReportGroup = strReportGroup
            Info.SelectSQL = strSelectSQL
            Info.FriendlySelectSQL = strFriendlySelectSQL
            Info.Parameters = strParameters
            Info.AutoSQL = strAutoSQL
            Info.ConnectionString = strConnectionString
            Info.ConnectionStringParsed = strConnectionStringParsed
            Info.ConnectionStringSys = strConnectionStringSys
            Info.ReportLocation = strReportLocation
            Info.CustomReportLocation = strCustomReportLocation
            Info.UserID = strUserID
            Info.ReportUseID = lngReportUseID
            Info.ReportObject = objReport
            Info.SQLConn = cn
            Info.DebugFile = strDebugFile
            Info.ConfirmationMessage = strConfirmationMessage
            Info.ConfirmationResult = booConfirmationResult
            Info.AutoRun = booSpecificReport

            Return Info
        End Get
        Set(ByVal Input As Report_Stuff)
            ' Copies every member into its backing field, including the SqlConnection into cn and
            ' the ReportDocument into objReport. UserID must be set before the form loads, because
            ' frmReport_Load builds gstrUserPath and the My Reports queries from it.
            strApplication = Input.Application
            strReportName = Input.ReportName
            intCopies = Input.Copies
            strOutputType = Input.OutputType
            strOutputDestination = Input.OutputDestination
            strReportGroup = Input.ReportGroup
            strSelectSQL = Input.SelectSQL
            strFriendlySelectSQL = Input.FriendlySelectSQL
            strParameters = Input.Parameters
            strAutoSQL = Input.AutoSQL
            strConnectionString = Input.ConnectionString
            strConnectionStringParsed = Input.ConnectionStringParsed
            strConnectionStringSys = Input.ConnectionStringSys
            strReportLocation = Input.ReportLocation
            strCustomReportLocation = Input.CustomReportLocation
            strUserID = Input.UserID
            lngReportUseID = Input.ReportUseID
            objReport = Input.ReportObject
            cn = Input.SQLConn
            strDebugFile = Input.DebugFile
            strConfirmationMessage = Input.ConfirmationMessage
            booConfirmationResult = Input.ConfirmationResult
            booSpecificReport = Input.AutoRun
        End Set
    End Property
    ''' <summary>
    ''' A value above zero when the form loads puts it into single-report mode. Populate_Report_Grid
    ''' resets the value to 0 whenever the form is not in that mode.
    ''' </summary>
    Public Property ReportID() As Long
        Get
            ReportID = lngReportID
        End Get
        Set(ByVal Input As Long)
            lngReportID = Input
        End Set
    End Property
    ''' <summary>
    ''' When True, frmReport_Load keeps the Options tab for a specific report that has options,
    ''' instead of hiding it.
    ''' </summary>
    Public Property IsStatements() As Boolean
        Get
            IsStatements = booIsStatements
        End Get
        Set(ByVal Input As Boolean)
            booIsStatements = Input
        End Set
    End Property

    ''' <summary>
    ''' Grid layouts are saved first, while the grids are still bound, because DestroyFrmReport then
    ''' clears the datasets behind them.
    ''' </summary>
    Private Sub frmReport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Grid_Layouts("Save", DataGridReports, "Reports")
        Grid_Layouts("Save", DataGridTables, "Tables")
        Grid_Layouts("Save", DataGridField, "Fields")

        'Save screen size settings
        My.Settings.DialogSize = Me.Size
        ' Persists the window size that frmReport_Load restores through My.Settings.DialogSize on
        ' the next open.
        My.Settings.Save()

        DestroyFrmReport()

        Dispose()
    End Sub
    ''' <summary>
    ''' Every dataset field must already hold an object, because each one is cleared and disposed in
    ''' turn and a field left as Nothing would throw before the rest are reached.
    ''' </summary>
    Private Sub DestroyFrmReport()
        'Clear out datasets.
        dsFieldSelect.Clear()
        dsResult.Clear()
        dsReports.Clear()
        dsParams.Clear()
        dsParamUsed.Clear()
        dsTemp.Clear()
        dsReportOptionsTableSelect.Clear()
        dsAgencySelect.Clear()
        dsCreditBalanceExclude.Clear()
        dsZeroBalanceExclude.Clear()
        dsAgency.Clear()
        dsReportUseTest.Clear()
        dsReportOptionsTest.Clear()
        dsParamTest.Clear()
        dsMyReports.Clear()
        dsTable.Clear()
        dsTableTest.Clear()
        dsField.Clear()
        dsTableSelectionAll.Clear()
        dsTableSelect.Clear()
        dsFieldInfo.Clear()
        dsFieldValue.Clear()
        dsFieldSelectValueGrid.Clear()
        dsTableSelectValGrid.Clear()
        dsTableOptions.Clear()
        dsTableSelectSaved.Clear()
        dsFieldCheck.Clear()
        dsMyReportTest.Clear()
        dsParamsPoPRpt.Clear()
        dsTableSelectCheckTbl.Clear()
        dsReportOptionsTableSelectUseSaved.Clear()
        dsReportSavedOptions.Clear()

        'and dispose them
        dsFieldSelect.Dispose()
        dsResult.Dispose()
        dsReports.Dispose()
        dsParams.Dispose()
        dsParamUsed.Dispose()
        dsTemp.Dispose()
        dsReportOptionsTableSelect.Dispose()
        dsAgencySelect.Dispose()
        dsCreditBalanceExclude.Dispose()
        dsZeroBalanceExclude.Dispose()
        dsAgency.Dispose()
        dsReportUseTest.Dispose()
        dsReportOptionsTest.Dispose()
        dsParamTest.Dispose()
        dsMyReports.Dispose()
        dsTable.Dispose()
        dsTableTest.Dispose()
        dsField.Dispose()
        dsTableSelectionAll.Dispose()
        dsTableSelect.Dispose()
        dsFieldInfo.Dispose()
        dsFieldValue.Dispose()
        dsFieldSelectValueGrid.Dispose()
        dsTableSelectValGrid.Dispose()
        dsTableOptions.Dispose()
        dsTableSelectSaved.Dispose()
        dsFieldCheck.Dispose()
        dsMyReportTest.Dispose()
        dsParamsPoPRpt.Dispose()
        dsTableSelectCheckTbl.Dispose()
        dsReportOptionsTableSelectUseSaved.Dispose()
        dsReportSavedOptions.Dispose()

        ' Forces a collection after the datasets are released.
        GC.Collect()
    End Sub
    ''' <summary>
    ''' Expects Report_Info and, for single-report mode, ReportID to be set before the form is
    ''' shown, because both are read here.
    ''' </summary>
    Private Sub frmReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strSQL As String
        Dim ex As Exception

        'Load screen size settings
        Me.Size = My.Settings.DialogSize

        ' The per-user folder is built from the roaming APPDATA path, the assembly's company and
        ' assembly names, and the user ID.
        gstrUserPath = Environ("APPDATA") & "\" & My.Application.Info.CompanyName & "\" & My.Application.Info.AssemblyName & "\" & Me.Report_Info.UserID

        ' SpecificReport_Info keeps a snapshot of the caller's settings, since the getter returns
        ' a new object built from the fields at this moment.
        If ReportID > 0 Then
            booSpecificReport = True
            SpecificReport_Info = Me.Report_Info
        Else
            booSpecificReport = False
            SpecificReport_Info = Nothing
        End If

        lngParamControls = 0

        Try
            ' Both extra tabs start hidden; each Hide_Tab call is wrapped separately, so a failure
            ' on the first still lets the second run.
            Hide_Tab(Me.TabSetup)
        Catch ex
        End Try
        Try
            Hide_Tab(Me.TabOptions)
        Catch ex
        End Try


        DataGridReports.DisplayLayout.GroupByBox.Hidden = True

        strMachineName = System.Environment.MachineName


        strSQL = "Select distinct ReportGroup from tblReport  order by ReportGroup"

        ' For this application, report groups come from tblReportGroup rows with Display=1, plus a
        ' "**My Reports" entry. That entry appears only when tblMyReports holds at least one row
        ' for the user, and Distinct collapses several rows into one. Outside single-report mode
        ' the INTERNAL group is left out.
        Select Case strApplication
            Case "Daldatec"
                ' Replace doubles any single quote in the user ID so it stays inside the SQL
                ' string literal.
                strSQL = "Select Distinct '**My Reports' as ReportGroup from tblMyReports where UserName='" & Replace(Me.Report_Info.UserID, "'", "''") & "' Union Select distinct ReportGroup from tblReportGroup where Display=1 order by ReportGroup"
                If booSpecificReport = False Then
                    strSQL = "Select Distinct '**My Reports' as ReportGroup from tblMyReports where UserName='" & Replace(Me.Report_Info.UserID, "'", "''") & "' Union Select distinct ReportGroup from tblReportGroup where Display=1 and ReportGroup<>'INTERNAL' order by ReportGroup"
                End If
            Case Else
                'nothing.
        End Select

        ' In single-report mode this replaces any query above with a one-row result holding the
        ' caller's group, so the combo offers just that group.
        If booSpecificReport Then
            strSQL = "Select '" & Replace(Report_Info.ReportGroup, "'", "''") & "' as ReportGroup"
        End If

        dsResult.Clear()
        Get_Dataset(dsResult, strSQL, Me.Report_Info)
        If Not IsNothing(dsResult) Then
            ' Binding with the same column as display and value lets strReportGroup, and later
            ' Populate_Report_Grid, work directly with group names.
            With cmbReports
                .DataSource = dsResult.Tables(0)
                .DisplayMember = "ReportGroup"
                .ValueMember = "ReportGroup"
                .SelectedValue = strReportGroup
            End With
            Populate_Report_Grid()
        Else
            MsgBox("Waah! We didn't get any data!")
        End If

        ' Shows the caller's copy count in txtCopies.
        Me.txtCopies.Text = intCopies

        Grid_Layouts("Load", DataGridReports, "Reports")
        Grid_Layouts("Load", DataGridTables, "Tables")
        ' Runs after the Reports and Tables layouts are loaded and before the Fields layout, so
        ' the report grid is rebound and its column hiding is applied again on top of the loaded
        ' layout.
        Populate_Report_Grid()
        Grid_Layouts("Load", DataGridField, "Fields")
        DataGridField.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.None
        DataGridReports.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.None
        DataGridTables.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.None


        ' The ReportID query in Populate_Report_Grid returns at most one row, so row 0 is the
        ' requested report. It is activated before Populate_Report runs.
        If booSpecificReport Then
            strReportName = Report_Info.ReportName
            booUseCurrentSetup = False

            Me.txtFriendlyName.Text = ""

            DataGridReports.Rows(0).Activate()
            Populate_Report()

            ' Locks the dialog to the requested report by disabling the grid and hiding the group
            ' selector and the My Reports buttons.
            DataGridReports.Enabled = False
            cmbReports.Visible = False
            GroupBox1.Visible = False
            Me.cmdShowMyReports.Visible = False
            Me.cmdMyReports.Visible = False
            ' The tests use booHasOptions and booHasParameters as they stand after
            ' Populate_Report. Index 1 is the Setup tab, going by the tab handler below.
            If booHasOptions And booIsStatements = False Then Hide_Tab(TabOptions)
            If booHasParameters Or booHasOptions Then
                TabControl1.SelectedIndex = 1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the list on each click of the combo, reading whatever SelectedValue holds at that
    ''' moment.
    ''' </summary>
    Private Sub cmbReports_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbReports.Click

        Populate_Report_Grid()
    End Sub
    Private Sub cmbReports_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbReports.LostFocus

    End Sub
    ''' <summary>
    ''' Three queries are tried in order and a later match overrides an earlier one. First the group
    ''' in the combo, then the user's saved reports matched to tblReport by FileName, then the
    ''' single ReportID in single-report mode.
    ''' </summary>
    Private Sub Populate_Report_Grid()
        Dim x As Integer
        Dim strCaption, strSQL As String

        dsReports.Clear()

        strSQL = "Select * From tblReport where ReportGroup='" & Replace(cmbReports.SelectedValue, "'", "''") & "'"

        ' This literal must match the group name produced by the group query in frmReport_Load.
        If cmbReports.SelectedValue = "**My Reports" Then
            strSQL = "Select Distinct tblReport.* from tblReport inner join tblMyReports on tblReport.FileName=tblMyReports.FileName where tblMyReports.UserName='" & Replace(Me.Report_Info.UserID, "'", "''") & "'"
        End If

        If booSpecificReport And ReportID > 0 Then
            strSQL = "Select * from tblReport where ReportID=" & ReportID
        End If

        Get_Dataset(dsReports, strSQL, Me.Report_Info)

        ' When browsing, the previous selection is dropped so no stale report ID carries over into
        ' a new list.
        If Not booSpecificReport Then
            lngReportID = 0
        End If
        DataGridReports.DataSource = dsReports.Tables(0)
        ' Only columns whose header caption, in lower case, is description, comment or filename
        ' stay visible. For example, a column captioned "FileName" stays and one captioned
        ' "ReportID" is hidden.
        For x = 0 To DataGridReports.DisplayLayout.Bands(0).Columns.Count - 1
            strCaption = DataGridReports.DisplayLayout.Bands(0).Columns(x).Header.Caption.ToLower
            Select Case strCaption
                Case "description"
                Case "comment"
                Case "filename"
                Case Else
                    DataGridReports.DisplayLayout.Bands(0).Columns(x).Hidden = True
            End Select
        Next
        DataGridReports.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.VisibleRows
        m_SelectedStyle = New DataGridViewCellStyle
        m_SelectedStyle.BackColor = Color.Blue
        DataGridReports.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.None

        ' A new list discards the previous report's setup, so both extra tabs are hidden until a
        ' report is chosen again.
        Hide_Tab(TabSetup)
        Hide_Tab(TabOptions)
    End Sub
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' If there is no active row, the ReportID read fails; with Resume Next that line is
        ' skipped and lngReportID keeps its earlier value.
        On Error Resume Next
        lngReportID = DataGridReports.ActiveRow.Cells("ReportID").ToString

        ' Leaving for the Report tab or entering the Tables tab rebuilds the SQL through
        ' Build_SQL. The Setup tab does nothing here.
        Select Case TabControl1.SelectedIndex
            Case 0 'Report
                Build_SQL()
                Exit Sub
            Case 1 'Setup
                Exit Sub
            Case 2 'tables
                ' When the table-options panel is hidden, the tables grid takes the whole tab and
                ' is anchored on all four sides, so it resizes with the window.
                If pnlTablestuff.Visible = False Then
                    DataGridTables.Size = TabOptions.Size
                    DataGridTables.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                End If

                Build_SQL()

        End Select
    End Sub

End Class
