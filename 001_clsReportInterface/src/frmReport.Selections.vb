Option Strict Off
Option Explicit On
Imports CrystalDecisions.CrystalReports.Engine
Partial Public Class frmReport
    Inherits System.Windows.Forms.Form
#Region "Optional Parameters"
    ''' <summary>
    ''' Drives the report set-up form: choosing a report in DataGridReports loads it, resets the
    ''' output choice and MyReports state, shows or hides the parameter and options tabs, rebuilds
    ''' the report use's table list from the Crystal report's tables and fills DataGridTables with
    ''' one row per table field. Double-clicking a table row opens that table's selection (a
    ''' tblTableSelect header, created on the spot if the row has none), and the selection can be
    ''' swapped for a saved one or have field values deleted. The handlers share lngReportUseID,
    ''' lngTableID and lngTableSelectID, so a table row must be opened before the selection buttons
    ''' act on the right table. After any change to a selection the stored selection SQL is
    ''' refreshed with Update_TableSelect_SQL and Build_SQL is called again.
    ''' </summary>
    Private Sub Populate_Grid_Combo()
        ' Removes rows from any earlier call before the dataset is refilled for the current report
        ' use.
        dsTableOptions.Clear()
        Dim i As Integer
        Dim SQL As String
        '3/4/7 added field selection and table selection columns to display
        SQL = "SELECT distinct tblReportUseTable.TableID, " & _
            "(case when tblReportUseTableSelect.TableSelectID is null then 0 else " & _
            "tblReportUseTableSelect.TableSelectID end) as TableSelectID, " & _
            "tblTableField.TableFieldID as FieldID, " & _
            "tblTable.FriendlyName as [Table Name], " & _
            "tblTableField.FriendlyName as Field," & _
            "(case when convert(nvarchar(512),tblTableSelectField.FriendlySelectSQL)>'**Z' then " & _
            "convert(nvarchar(512),tblTableSelectField.FriendlySelectSQL) else '' end) as [Field Selection], " & _
            "(case when tblTableSelect.FriendlyName>'**Z' then tblTableSelect.FriendlyName else '' end) as [Table Selection] " & _
            "from tblReportUseTable " & _
            "inner join tblTable on tblReportUseTable.TableID=tblTable.TableID " & _
            "inner join tblTableField on tblTable.TableID=tblTableField.TableID " & _
            "left outer join tblReportUseTableSelect on tblReportUseTable.ReportUseID=" & _
            " tblReportUseTableSelect.ReportUseID and tblReportUseTable.TableID=tblReportUseTableSelect.TableID " & _
            "left outer join tblTableSelect on " & _
            "tblReportUseTableSelect.TableSelectID=tblTableSelect.TableSelectID " & _
            " left outer join tblTableSelectField on " & _
            "tblTableSelect.TableSelectID = tblTableSelectField.TableSelectID AND tblTableField.TableFieldID=tblTableSelectField.FieldID " & _
            " where tblReportUseTable.ReportUseID=" & lngReportUseID & _
            " order by [Table Name], field"
        ' The query gives one row per field of every table tied to lngReportUseID. Because of the
        ' left joins, a table with no selection still appears, with TableSelectID turned from null
        ' into 0 and both selection columns blank. Selection text shows only when it compares
        ' above '**Z', so the '**Created on ...' placeholder names compare lower and show as
        ' blank.
        Get_Dataset(dsTableOptions, SQL, Report_Info)
        If dsTableOptions.Tables(0) Is Nothing Then
            'nothing selected to have values so have to pick which table 
        End If
        On Error GoTo 0


        ' Columns are sized to fit the rows currently visible rather than every row in the table.
        DataGridTables.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.VisibleRows

        DataGridTables.DataSource = _
            dsTableOptions.Tables(0)
        ' Only the four caption columns stay visible. TableID, TableSelectID and FieldID are
        ' hidden but stay in the row, because DataGridTables_DoubleClickCell reads TableID and
        ' TableSelectID from the active row.
        For i = 0 To DataGridTables.DisplayLayout.Bands(0).Columns.Count - 1
            Select Case DataGridTables.DisplayLayout.Bands(0).Columns(i).Header.Caption.ToLower
                Case "table name"

                Case "field"

                Case "field selection"

                Case "table selection"

                Case Else
                    DataGridTables.DisplayLayout.Bands(0).Columns(i).Hidden = True
            End Select
        Next i
        ' Restores the layout kept under "Tables", which the column-move and double-click handlers
        ' save.
        Grid_Layouts("Load", DataGridTables, "Tables")
        Build_SQL()
    End Sub
    Private Sub cmbTableSelectSaved_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Fills cmbTableSelectSaved with the named selections for lngTableID. The '**Z' test leaves
    ''' out the '**Created on' placeholder headers. When no named selection exists, the combo and
    ''' the save panel are hidden.
    ''' </summary>
    Private Sub Populate_TableSelect_Saved()
        Dim SQL As String
        SQL = "Select Distinct FriendlyName, TableSelectID from tblTableSelect where" & _
           " FriendlyName>'**Z' and TableID=" & lngTableID & " Order by FriendlyName"
        dsTableSelectSaved.Clear()
        Get_Dataset(dsTableSelectSaved, SQL, Report_Info)
        If dsTableSelectSaved.Tables(0).Rows.Count > 0 Then
            With cmbTableSelectSaved
                .Visible = True
                .DataSource = dsTableSelectSaved.Tables(0)
                .DisplayMember = "FriendlyName"
                .ValueMember = "TableSelectID"
            End With
            ' Re-selects the selection already in use so the combo agrees with lngTableSelectID; 0
            ' means none is open.
            If lngTableSelectID > 0 Then
                cmbTableSelectSaved.SelectedValue = lngTableSelectID
            End If
            pnlTableSaveStuff.Visible = True
        Else
            cmbTableSelectSaved.Visible = False
            pnlTableSaveStuff.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Points this report use's current table at the saved selection chosen in the combo. It stores
    ''' the new ID in tblReportUseTableSelect first, refreshes that selection's SQL, then reloads
    ''' the form, the value controls and the report SQL. booValueChanged is cleared as after
    ''' DataGridTables_DoubleClickCell.
    ''' </summary>
    Private Sub cmdUseTableSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUseTableSelect.Click
        Dim SQL As String
        lngTableSelectID = cmbTableSelectSaved.SelectedValue
        SQL = "update tblReportUseTableSelect set TableSelectID=" & lngTableSelectID & _
            " Where ReportUseID=" & lngReportUseID & " AND TableID=" & lngTableID
        Execute_SQL(SQL, Report_Info)
        Update_TableSelect_SQL(Report_Info, lngTableSelectID)
        txtFriendlyName.Text = cmbTableSelectSaved.Text
        Populate_TableSelect_Form()
        Populate_Value_Controls()
        Build_SQL()
        booValueChanged = False
    End Sub

    ''' <summary>
    ''' Setting lngTableSelectID to 0 is the state Check_Table_Select_Header reads as "insert a new
    ''' header".
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As Object, ByVal e As System.EventArgs)
        lngTableSelectID = 0
        Populate_TableSelect_Form()
    End Sub

    ''' <summary>
    ''' TOP 1 returns at most one row, so Populate_Field runs and pnlField is shown once, and only
    ''' when the open selection has at least one detail row whose FieldID matches a tblTableField
    ''' row. Focus moves to cmbOperator either way.
    ''' </summary>
    Private Sub Check_Field_Panel()
        '3/13/3.. make sure have field listed before displaying pnlField
        Dim dr As DataRow
        Dim SQL As String
        SQL = "Select top 1 tblTableSelectFieldDet.FieldID from tblTableSelectFieldDet" & _
                    " inner join tblTableField on tblTableSelectFieldDet.FieldID=tblTableField.TableFieldID" & _
                    " and tblTableSelectFieldDet.TableSelectID=" & lngTableSelectID & _
                    " order by tblTableField.FriendlyName"
        dsFieldCheck.Clear()
        Get_Dataset(dsFieldCheck, SQL, Report_Info)
        If dsFieldCheck.Tables(0).Rows.Count > 0 Then
            For Each dr In dsFieldCheck.Tables(0).Rows
                Populate_Field()
                pnlField.Visible = True
            Next
        End If
        cmbOperator.Focus()
    End Sub
    Private Sub cmbOperator_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        '10/27/3 put code onto lost focus of the value combo so when the value updated the value controls are checked

    End Sub
    ''' <summary>
    ''' Shows the value editors that suit cmbOperator.Text and FieldInfo("FieldType"), then puts
    ''' cmdAddValue next in tab order after the last editor shown. The 999 default keeps the button
    ''' last when the type matches no case. For example, "Between" with a DATE field shows dtmValue
    ''' and dtmValue2; if dtmValue2.TabIndex is 40, cmdAddValue gets 41.
    ''' </summary>
    Private Sub Populate_Value_Controls()
        'Activates the appropriate value controls

        cmdAddValue.TabIndex = 999
        ' The operator text must match exactly, including case, for the two-value layout to be
        ' chosen.
        Select Case cmbOperator.Text
            Case "Between", "Not Between"
                'date and combo with checkbox
                Select Case FieldInfo("FieldType").ToString.ToUpper
                    Case "COMBO", "NUMBER", "NUMERIC"
                        'Between
                        dtmValue.Visible = False
                        cmbValues.Visible = True
                        dtmValue2.Visible = False
                        cmbValues2.Visible = True
                        lblTo.Visible = True
                        cmdAddValue.TabIndex = cmbValues2.TabIndex + 1
                    Case "DATE"
                        'between
                        'favor to date value
                        cmbValues.Visible = False
                        dtmValue.Visible = True
                        dtmValue2.Visible = True
                        cmbValues2.Visible = False
                        lblTo.Visible = True
                        cmdAddValue.TabIndex = dtmValue2.TabIndex + 1

                End Select
            Case Else
                'Others than “Between”
                cmbValues2.Visible = False
                dtmValue2.Visible = False
                lblTo.Visible = False
                Select Case FieldInfo("FieldType").ToString.ToUpper
                    Case "COMBO", "NUMBER", "NUMERIC"
                        'boolean, combo, number as combo and numeric as combo
                        dtmValue.Visible = False
                        cmbValues.Visible = True
                        dtmValue2.Visible = False
                        cmbValues2.Visible = False
                        chkValue.Visible = False
                        lblTo.Visible = False
                        cmdAddValue.TabIndex = cmbValues.TabIndex + 1
                    Case "DATE"
                        'date value
                        cmbValues.Visible = False
                        dtmValue.Visible = True
                        dtmValue2.Visible = False
                        cmbValues2.Visible = False
                        lblTo.Visible = False
                        cmdAddValue.TabIndex = dtmValue.TabIndex + 1
                        chkValue.Visible = False
                    Case "BOOLEAN"
                        'boolean tristate checkbox
                        dtmValue.Visible = False
                        cmbValues.Visible = False
                        dtmValue2.Visible = False
                        cmbValues2.Visible = False
                        chkValue.Visible = True
                        lblTo.Visible = False
                        cmdAddValue.TabIndex = chkValue.TabIndex + 1
                End Select

        End Select
    End Sub
#End Region

#Region "Datagrids Events"
    ''' <summary>
    ''' Sets the report list to the "**My Reports" entry, then refills the report grid for it.
    ''' </summary>
    Private Sub cmdShowMyReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowMyReports.Click
        cmbReports.SelectedValue = "**My Reports"
        Populate_Report_Grid()
    End Sub
    ''' <summary>
    ''' Sets up the form for the report in DataGridReports.ActiveRow. It needs
    ''' Report_Info.ReportObject already loaded, as DataGridReports_DoubleClickRow does before
    ''' calling it. Me.Text is used as a progress line while the steps run.
    ''' </summary>
    Private Sub Populate_Report()
        Dim SQL As String

        lngReportID = DataGridReports.ActiveRow.Cells("ReportID").Value
        Me.Text = DataGridReports.ActiveRow.Cells("Description").Value & " - Setting up report"
        Me.Cursor = Cursors.WaitCursor
        txtFieldName.Text = ""
        txtReportUseFriendlyName.Text = ""

        'check if report is in MyReports table by current user
        booInMyReports = False
        booPreviousReportRun = False
        cmdMyReports.Text = "Add Report to MyReports"
        ' An empty OutputType or "Output" becomes "Preview". "Preview" falls to Case Else below,
        ' so the window radio button is checked.
        If Report_Info.OutputType = "" Or Report_Info.OutputType = "Output" Then
            strOutputType = "Preview"
        Else
            strOutputType = Report_Info.OutputType
        End If
        Select Case strOutputType
            Case "Print with Dialog"
                RadioButtonPrinterSel.Checked = True
            Case "Print No Dialog"
                RadioButtonPrinterDefault.Checked = True
            Case "Export"
                RadioButtonExport.Checked = True
            Case Else
                RadioButtonWindow.Checked = True
        End Select
        OutputDestination_Changed(strOutputType)
        lblOutput.Text = strOutputType
        dsMyReportTest.Clear()
        ' Single quotes in the user ID and file name are doubled for the SQL literal. Appending ""
        ' turns a null FileName cell into an empty string. Any matching row means the report is
        ' already in the user's MyReports.
        Get_Dataset(dsMyReportTest, "Select * from tblMyReports where UserName='" & Replace(Report_Info.UserID, "'", "''") & "' AND FileName='" & Replace(DataGridReports.ActiveRow.Cells("FileName").Value & "", "'", "''") & "'", Report_Info)
        If dsMyReportTest.Tables(0).Rows.Count > 0 Then
            booInMyReports = True
            cmdMyReports.Text = "Remove Report from MyReports"
        End If
        lblReportName.Text = DataGridReports.ActiveRow.Cells("Description").Value & ""
        lngReportUseID = 0
        SQL = "Select * from tblReportUse where 1=0"
        Find_ReportUseID()
        lngReportOptionsID = 0
        txtReportUseFriendlyName.Text = ""
        txtReportUseFriendlyName.Visible = False
        pnlReportSelectionsUse.Visible = False

        'check for variable list to set up
        Me.Text = DataGridReports.ActiveRow.Cells("Description").Value & " - Checking Optional Parameters"
        ' Each Hide_Tab call has its own Try, so an exception from one is discarded and does not
        ' stop the other or the rest of the set-up.
        Try
            Hide_Tab(TabSetup)
        Catch ex As Exception
        End Try
        Try
            Hide_Tab(TabOptions)
        Catch ex As Exception
        End Try
        Display_Report_Options()
        Me.Text = DataGridReports.ActiveRow.Cells("Description").Value & " - Creating Report Object"
        Me.Text = DataGridReports.ActiveRow.Cells("Description").Value & " - Report Object Created"
        Me.Text = DataGridReports.ActiveRow.Cells("Description").Value & " - Got copy of Report Object"

        dsParamsPoPRpt.Clear()
        Test_Custom_Params(Report_Info)
        ' Required parameters are tblReportDet rows whose SortSelect starts with PARAM. They are
        ' ordered by the number after the five-character prefix, not by text. For example,
        ' 'PARAM12' gives right(...,7-5) = '12', cast to 12, so PARAM2 comes before PARAM10.
        Get_Dataset(dsParamsPoPRpt, "Select * From tblReportDet where ReportID=" & lngReportID & " AND SortSelect like 'PARAM%'" & " order by cast(right(sortselect,len(sortselect)-5) as int)", Report_Info)
        If dsParamsPoPRpt.Tables(0).Rows.Count > 0 Then
            booHasParameters = True
        Else
            booHasParameters = False
        End If
        If booHasParameters Then
            Try
                Me.Text = DataGridReports.ActiveRow.Cells("Description").Value & " " & dsParamsPoPRpt.Tables(0).Rows.Count & " required selections"
                ' The setup tab is put back from colRemovedTabs by its key and then removed from
                ' the collection, so a later removal can add it under the same key again.
                TabControl1.Controls.Add(colRemovedTabs("TabSetup"))
                colRemovedTabs.Remove("TabSetup")
                Me.Text = DataGridReports.ActiveRow.Cells("Description").Value & " - About to populate setup tab"
                Populate_Setup_tab()
                Me.Text = DataGridReports.ActiveRow.Cells("Description").Value & " - Setup tab populated"
            Catch ex As Exception
            End Try
        Else
            Try
                With TabSetup
                    ' Collection.Add throws on a key already present. If TabSetup was already
                    ' removed, the exception is swallowed and the tab stays off.
                    colRemovedTabs.Add(TabSetup, TabSetup.Name)
                    TabControl1.Controls.Remove(TabSetup)
                End With
            Catch ex As Exception
            End Try
        End If
        ' Whenever TabOptions exists it is taken off and pnlTablestuff is hidden, whatever the
        ' report has; nothing later in this method puts the tab back.
        If TabOptions Is Nothing = True Then
            'had parametes but no options
        Else
            Try
                pnlTablestuff.Visible = False
                With TabOptions
                    colRemovedTabs.Add(TabOptions, TabOptions.Name)
                    TabControl1.Controls.Remove(TabOptions)
                End With
            Catch ex As Exception
            End Try
        End If

        'Determine that report isn't looking for an option selection rather than just reporting whatever is returned
        '1/6/5 zero out any table options
        booHasOptions = False
        Me.Text = DataGridReports.ActiveRow.Cells("Description").Value & " - Checking Tables for Optional Selections"
        ' Deletes the report use's table rows so the list is rebuilt only from the tables of the
        ' loaded Crystal report. booHasOptions was reset just above, so only Check_For_Options in
        ' this pass can set it.
        SQL = "Delete from tblReportUseTable where ReportUseID=" & lngReportUseID
        Execute_SQL(SQL, Report_Info)
        Dim myTable As CrystalDecisions.CrystalReports.Engine.Table
        For Each myTable In Report_Info.ReportObject.Database.Tables
            Check_For_Options(myTable.Name)
        Next
        ' DataGridTables is refilled only when some table offers optional selections.
        If booHasOptions Then
            Me.Text = DataGridReports.ActiveRow.Cells("Description").Value & " - Set Up for Optional Selections"
            Populate_Grid_Combo()
        End If
        Build_SQL()
        Me.Text = DataGridReports.ActiveRow.Cells("Description").Value & ""

        pnlOutput.Visible = True
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub DataGridReports_CursorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridReports.CursorChanged
    End Sub
    ''' <summary>
    ''' The grid is disabled while the report loads so a second double-click cannot start another
    ''' load. An exception is shown, and the grid and cursor are given back.
    ''' </summary>
    Private Sub DataGridReports_DoubleClickRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles DataGridReports.DoubleClickRow
        Try

            DataGridReports.Enabled = False
            'get the report info for that report
            strReportName = DataGridReports.ActiveRow.Cells("FileName").Value
            booUseCurrentSetup = False
            Report_Info.ReportName = strReportName
            Load_The_Report(Report_Info)
            txtFriendlyName.Text = ""
            ' A selection still open from the previous report is saved and the table grid refilled
            ' before the new report is set up.
            If lngTableSelectID > 0 Then
                Save_TableSelect()
                Populate_Grid_Combo()
            End If

            ' Lets the form repaint and handle pending messages before the longer Populate_Report
            ' work.
            System.Windows.Forms.Application.DoEvents()
            Populate_Report()
            ' Opens the second tab when the report has required parameters or optional tables to
            ' set.
            If booHasParameters = True Or booHasOptions = True Then
                TabControl1.SelectedIndex = 1
            End If
            DataGridReports.Enabled = True

        Catch ex As Exception
            DataGridReports.Enabled = True
            Me.Cursor = Cursors.Arrow
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub DataGridReports_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles DataGridReports.InitializeLayout
    End Sub
    ''' <summary>
    ''' Saves the table grid layout after a column is moved so Populate_Grid_Combo restores it next
    ''' time.
    ''' </summary>
    Private Sub DataGridTables_AfterColPosChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterColPosChangedEventArgs) Handles DataGridTables.AfterColPosChanged
        Grid_Layouts("Save", DataGridTables, "Tables")
    End Sub
    Private Sub DataGridTables_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles DataGridTables.InitializeLayout

    End Sub
    ''' <summary>
    ''' Opens the clicked table's selection for editing. TableID and TableSelectID come from the
    ''' hidden columns. TableSelectID is 0 when the table has no selection yet, and
    ''' Check_Table_Select_Header then creates one before the form is filled. The grid is hidden and
    ''' pnlTablestuff takes its place.
    ''' </summary>
    Private Sub DataGridTables_DoubleClickCell(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickCellEventArgs) Handles DataGridTables.DoubleClickCell
        'if the table has a selection 
        'then show those selections in the datagrid
        'if not then just leave as is
        If DataGridTables.ActiveRow Is Nothing Then
        Else
            lngTableSelectID = 0
            ' Saves the layout while the grid is still visible and before it is hidden below.
            Grid_Layouts("Save", DataGridTables, "Tables")
            lngTableID = DataGridTables.ActiveRow.Cells("TableID").Value
            lngTableSelectID = DataGridTables.ActiveRow.Cells("TableSelectID").Value
            txtTableName.Enabled = False
            txtFieldName.Enabled = False

            txtFriendlyName.Text = ""
            cmbTableSelectSaved.Text = ""
            pnlNameToSave.Visible = False
            Check_Table_Select_Header()
            Populate_TableSelect_Form()
            Populate_Field()
            DataGridTables.Refresh()
            DataGridTables.Visible = False
            txtTableName.Text = DataGridTables.ActiveRow.Cells("Table Name").Value
            txtFieldName.Text = DataGridTables.ActiveRow.Cells("Field").Value
            txtTableName.Enabled = False
            txtFieldName.Enabled = False
            pnlTablestuff.Visible = True
            booValueChanged = False
            cmbOperator.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Acts only when lngTableSelectID is 0. It inserts a header whose name is built from the time,
    ''' user and machine, then reads the row back by that name to learn its generated TableSelectID.
    ''' If several rows share the name, the loop keeps the last one returned. The '**' prefix keeps
    ''' this placeholder name below '**Z', so it stays out of the saved-selection combo until
    ''' renamed.
    ''' </summary>
    Private Sub Check_Table_Select_Header()
        Dim SQL As String
        Dim mySelectName As String
        Dim dr As DataRow
        If lngTableSelectID = 0 Then
            ' Now() is turned into text in the current culture's date format, so two headers made
            ' by the same user on the same machine within one second get the same name.
            mySelectName = "**Created on " & Now() & " by " & Report_Info.UserID & " on " & System.Environment.MachineName
            SQL = "Insert into tblTableSelect (UserID,TableID,FriendlyName, SelectSQL, FriendlySelectSQL) Values" & _
                    "('" & Replace(Report_Info.UserID, "'", "''") & "'," & lngTableID & ",'" & _
                        Replace(mySelectName, "'", "''") & "','',''" & ")"
            Execute_SQL(SQL, Report_Info)
            SQL = "Select * from tblTableSelect where FriendlyName='" & _
                Replace(mySelectName, "'", "''") & "'"
            dsTableSelectCheckTbl.Clear()
            Get_Dataset(dsTableSelectCheckTbl, SQL, Report_Info)
            For Each dr In dsTableSelectCheckTbl.Tables(0).Rows
                lngTableSelectID = dr.Item("TableSelectID")
            Next
            Check_Report_TableSelect()
            ' Any non-blank typed name replaces the placeholder straight away. Quotes are doubled
            ' before the name goes into the SQL literal.
            If Trim(txtFriendlyName.Text) > "" Then
                'just created this select so it should only have ** created on now() by user
                'so other than the starter SQL just rename it to whatever has been typed in now
                SQL = "Update tblTableSelect set FriendlyName='" & _
                    Trim(Replace(txtFriendlyName.Text, "'", "''")) & _
                    "' where TableSelectID=" & lngTableSelectID
                Execute_SQL(SQL, Report_Info)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the saved selection chosen in the combo and refreshes its SQL and the report SQL.
    ''' Unlike cmdUseTableSelect_Click, it does not change which selection tblReportUseTableSelect
    ''' points to.
    ''' </summary>
    Private Sub cmdTableSelectionUse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTableSelectionUse.Click
        'This is to modify an existing TableSelect and resave
        '7/12/5 change to utilize the existing TableSelectID on the screen

        lngTableSelectID = cmbTableSelectSaved.SelectedValue
        Populate_TableSelect_Form()
        Update_TableSelect_SQL(Report_Info, lngTableSelectID)
        Build_SQL()
    End Sub
    ''' <summary>
    ''' Rebuilds the report SQL once the grid has removed the rows.
    ''' </summary>
    Private Sub DataGridField_AfterRowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridField.AfterRowsDeleted
        Build_SQL()

    End Sub
    Private Sub DataGridField_BeforeRowsDeleted(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles DataGridField.BeforeRowsDeleted
    End Sub
    ''' <summary>
    ''' On Delete, asks for confirmation with No as the default button, then deletes the stored
    ''' detail row behind each selected grid row. It then refreshes the selection SQL once for all
    ''' rows, reloads the form and report SQL and redraws the value grid. The question is asked
    ''' before checking whether any row is selected.
    ''' </summary>
    Private Sub DataGridField_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridField.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Delete Then
            Dim SQL As String
            Dim dgRow As Infragistics.Win.UltraWinGrid.UltraGridRow
            If MsgBox("Are you sure you want to clear this value for this optional selection?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Critical) = MsgBoxResult.No Then Exit Sub
            If Me.DataGridField.Selected.Rows.Count > 0 Then
                For Each dgRow In Me.DataGridField.Selected.Rows
                    ' Each row is removed from tblTableSelectFieldDet by its own
                    ' TableSelectFieldDetID, taken from the row's cell.
                    SQL = "Delete from tblTableSelectFieldDet where TableSelectFieldDetID=" & dgRow.Cells("TableSelectFieldDetID").Value.ToString
                    Execute_SQL(SQL, Report_Info)
                Next dgRow
                Update_TableSelect_SQL(Report_Info, lngTableSelectID)
                Populate_TableSelect_Form()
                Build_SQL()
                Display_ValueGrid()
            End If
        End If
    End Sub

#End Region
End Class
