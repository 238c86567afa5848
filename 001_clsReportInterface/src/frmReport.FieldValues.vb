Imports System.Data.SqlClient
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Partial Public Class frmReport : Inherits System.Windows.Forms.Form

    Private Sub Populate_Field()
        Dim lngTableFieldID As Long

        ' ActiveRow must not be Nothing here; its FieldID cell names the tblTableField row to
        ' load.
        lngTableFieldID = DataGridTables.ActiveRow.Cells("FieldID").Value
        Debug_to_Log("Populating field for TableFieldID " & lngTableFieldID, Report_Info)
        dsFieldInfo.Clear()
        Dim strSQL As String

        strSQL = "Select tblTableField.*, tblTable.FriendlyName as TableFriendlyName " &
        "from tblTableField inner join tblTable " &
        "on tblTableField.TableID=tblTable.TableID " &
        "where TableFieldID=" & lngTableFieldID
        Get_Dataset(dsFieldInfo, strSQL, Report_Info)
        Dim row As DataRow
        ' The query filters on one TableFieldID, so the loop normally runs once; if it returns no
        ' rows, FieldInfo keeps whatever row it held before.
        For Each row In dsFieldInfo.Tables(0).Rows
            lblField.Text = "TABLE: " & row("TableFriendlyName") & " FIELD: " & row("FriendlyName")
            FieldInfo = row 'Store fieldinfo
        Next

        ' Display_ValueGrid reads FieldInfo, so it has to follow the loop above.
        Display_ValueGrid()

        'Set the operators
        cmbOperator.Items.Clear()
        cmbOperator.Items.Add("Equals")
        ' Boolean fields get only Equals, because the empty Then branch adds nothing.
        If FieldInfo.Item("FieldType").ToString.ToUpper = "BOOLEAN" Then
        Else
            cmbOperator.Items.Add("Does Not Equal")
            cmbOperator.Items.Add("Greater Than")
            cmbOperator.Items.Add("Less Than")
            cmbOperator.Items.Add("Greater Than or Equals")
            cmbOperator.Items.Add("Less Than or Equals")
        End If
        cmbOperator.Text = "Equals"
        ' Range operators appear only when AllowRange is set on a non-boolean field, and Between
        ' then replaces Equals as the default; a remembered operator on the next line overrides
        ' either.
        If FieldInfo.Item("AllowRange") And (Not FieldInfo.Item("FieldType").ToString.ToUpper = "BOOLEAN") Then
            cmbOperator.Items.Add("Between")
            cmbOperator.Items.Add("Not Between")
            cmbOperator.Text = "Between"
        End If
        If strLastOperator > "" Then cmbOperator.Text = strLastOperator

        Dim dsValueList2 As DataSet
        Select Case FieldInfo.Item("FieldType").ToString.ToUpper
            Case "COMBO", "NUMBER", "NUMERIC"
                dsFieldValue.Reset()
                Get_Dataset(dsFieldValue, FieldInfo.Item("SelectSQL"), Report_Info)

                'Load up the second combo in case of a range
                dsValueList2 = New DataSet
                Get_Dataset(dsValueList2, FieldInfo.Item("SelectSQL"), Report_Info)

                With cmbValues
                    .DataSource = dsFieldValue.Tables(0)
                    .DisplayMember = "Label"
                    .ValueMember = "Value"
                    .DropDownStyle = ComboBoxStyle.DropDownList
                    .AutoCompleteMode = AutoCompleteMode.Append
                    .AutoCompleteSource = AutoCompleteSource.ListItems
                End With

                With cmbValues2
                    .DataSource = dsValueList2.Tables(0)
                    .DisplayMember = "Label"
                    .ValueMember = "Value"
                    .DropDownStyle = ComboBoxStyle.DropDownList
                    .AutoCompleteMode = AutoCompleteMode.Append
                    .AutoCompleteSource = AutoCompleteSource.ListItems
                End With

            ' Both ends of a date range start at today.
            Case "DATE"
                With dtmValue
                    .Value = Date.Today
                End With
                With dtmValue2
                    .Value = Date.Today
                End With
            Case "BOOLEAN"
                chkValue.Checked = True
        End Select
        Populate_Value_Controls()

        pnlTableSelect.Visible = True 'The panel that shows the fields and allows values to be populated
        pnlField.Visible = True  'The panel that shows the field and allows the value to be added
        cmbOperator.Focus()
    End Sub
    ''' <summary>
    ''' Lists the values already stored for this table selection and field, sorted by their friendly
    ''' text, hides the raw values and key columns, and relabels the value columns.
    ''' </summary>
    Private Sub Display_ValueGrid()

        Dim strSQL As String
        Debug_to_Log("Displaying ValueGrid", Report_Info)
        strSQL = "Select Operator, FriendlyFieldValue, FieldValue, FriendlyFieldValue2, FieldValue2" _
            & ", TableSelectID, FieldID, TableSelectFieldDetID from tblTableSelectFieldDet where TableSelectID=" _
            & lngTableSelectID & " AND FieldID=" & FieldInfo.Item("TableFieldID") _
            & " Order by FriendlyFieldValue"
        dsFieldSelectValueGrid.Clear()
        Get_Dataset(dsFieldSelectValueGrid, strSQL, Report_Info)
        With DataGridField
            .DataSource = dsFieldSelectValueGrid.Tables(0)
        End With
        Dim intCounter As Integer
        ' Only the raw-value and ID captions reach the hiding case; the other listed captions
        ' match empty cases and stay visible.
        For intCounter = 0 To DataGridField.DisplayLayout.Bands(0).Columns.Count - 1
            Select Case DataGridField.DisplayLayout.Bands(0).Columns(intCounter).Header.Caption.ToString.ToLower
                Case "operator"
                Case "friendlyfieldvalue"
                Case "friendlyfieldvalue2"
                Case FieldInfo.Item("FriendlyName").ToString.ToLower
                Case "through"
                Case "fieldvalue", "fieldvalue2", "tableselectID", "fieldid", "tableselectfielddetid", "tableselectid"
                    DataGridField.DisplayLayout.Bands(0).Columns(intCounter).Hidden = True
            End Select
        Next
        ' The captions are set after the saved layout is applied, so they take effect last.
        Grid_Layouts("Load", DataGridField, "Fields")
        DataGridField.DisplayLayout.Bands(0).Columns("FriendlyFieldValue").Header.Caption = FieldInfo.Item("FriendlyName")
        DataGridField.DisplayLayout.Bands(0).Columns("FriendlyFieldValue2").Header.Caption = "Through"
        DataGridField.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True
    End Sub
    Private Sub cmdAddField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Populate_Field()
    End Sub
    ''' <summary>
    ''' Builds raw and friendly SQL literals from whichever value controls suit the field type,
    ''' deletes stored rows the new one supersedes, inserts it, and refreshes the stored selection,
    ''' grid and summary.
    ''' </summary>
    Private Sub cmdAddValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddValue.Click
        Debug_to_Log("Adding value for field", Report_Info)
        Dim strSQL As String
        Dim strValue As String
        Dim strValue2 As String
        Dim strFriendlyValue As String
        Dim strFriendlyValue2 As String

        strSQL = ""
        ' Called before lngTableSelectID is used in the statements below.
        Check_Table_Select_Header()
        strValue = ""
        strFriendlyValue = ""
        strValue2 = ""
        strFriendlyValue2 = ""

        Select Case FieldInfo.Item("FieldType").ToString.ToUpper
            Case "COMBO", "NUMBER", "NUMERIC"
                ' Values are quoted with embedded quotes doubled, numbers included; a selected
                ' value O'Neil becomes 'O''Neil'.
                strValue = "'" & Replace(cmbValues.SelectedValue, "'", "''") & "'"
                strFriendlyValue = "'" & Replace(cmbValues.Text, "'", "''") & "'"

                ' The second value is read only when its combo is shown; an empty selection leaves
                ' strValue2 empty.
                If cmbValues2.Visible Then
                    If CStr(cmbValues2.SelectedValue) > "" Then strValue2 = "'" & Replace(cmbValues2.SelectedValue, "'", "''") & "'"
                    If cmbValues2.Text > "" Then strFriendlyValue2 = "'" & Replace(cmbValues2.Text, "'", "''") & "'"
                End If

            Case "DATE"
                ' The stored value is the text of a Crystal DateTime expression starting at
                ' midnight: a picker on day D of month M of year Y gives 'DateTime(Y,M,D,0,0,0)'.
                strValue = "'DateTime(" & dtmValue.Value.Year & "," & dtmValue.Value.Month & "," & dtmValue.Value.Day & ",0,0,0)'"
                strFriendlyValue = "'" & Format(dtmValue.Value, "MM/dd/yyyy") & "'"

                If dtmValue2.Visible Then
                    ' The range end uses 23:59:59, so the whole last day is included.
                    strValue2 = "'DateTime(" & dtmValue2.Value.Year & "," & dtmValue2.Value.Month & "," & dtmValue2.Value.Day & ",23,59,59)'"
                    strFriendlyValue2 = "'" & Format(dtmValue2.Value, "MM/dd/yyyy") & "'"
                End If
            ' Booleans are stored as the literal 'True' or 'False' for both the raw and the
            ' friendly value.
            Case "BOOLEAN"
                If chkValue.Checked Then
                    strValue = "'True'"
                Else
                    strValue = "'False'"
                End If
                strFriendlyValue = strValue
        End Select
        strSQL = ""
        If lngTableSelectFieldDetID = 0 Then
            Select Case cmbOperator.Text
                ' Equals and Does Not Equal replace only a row with the same value, so distinct
                ' values accumulate. Greater and Less replace any earlier lower or upper bound,
                ' keeping one of each per field. Between and Not Between match no case and delete
                ' nothing.
                Case "Equals", "Does Not Equal"
                    strSQL = "Delete from tblTableSelectFieldDet where TableSelectID=" & lngTableSelectID _
                        & " AND FieldID=" & DataGridTables.ActiveRow.Cells("FieldID").Value _
                        & " AND FieldValue=" & strValue
                Case "Greater Than", "Greater Than or Equals"
                    strSQL = "Delete from tblTableSelectFieldDet where TableSelectID=" & lngTableSelectID _
                        & " AND FieldID=" & DataGridTables.ActiveRow.Cells("FieldID").Value _
                        & " AND Operator like 'Greater Than%'"
                Case "Less Than", "Less Than or Equals"
                    strSQL = "Delete from tblTableSelectFieldDet where TableSelectID=" & lngTableSelectID _
                        & " AND FieldID=" & DataGridTables.ActiveRow.Cells("FieldID").Value _
                        & " AND Operator like 'Less Than%'"
            End Select
            ' A boolean field keeps a single row: all its rows are removed, whatever the case
            ' above chose.
            If FieldInfo.Item("FieldType").ToString.ToUpper = "BOOLEAN" Then
                strSQL = "Delete from tblTableSelectFieldDet where TableSelectID=" & lngTableSelectID _
                        & " AND FieldID=" & DataGridTables.ActiveRow.Cells("FieldID").Value
            End If
            ' strSQL is empty here only for Between and Not Between.
            If strSQL > "" Then
                Execute_SQL(strSQL, Report_Info)
            End If
            strSQL = "Insert into tblTableSelectFieldDet (TableSelectID,FieldID,FieldValue,FriendlyFieldValue,Operator"
            ' Only the range operators fill the second value columns.
            If cmbOperator.Text = "Between" Or cmbOperator.Text = "Not Between" Then
                strSQL = strSQL + ",FieldValue2,FriendlyFieldValue2"
            End If
            strSQL = strSQL + ") VALUES(" & lngTableSelectID & "," & DataGridTables.ActiveRow.Cells("FieldID").Value & ","
            strSQL = strSQL & strValue
            strSQL = strSQL + "," & strFriendlyValue
            strSQL = strSQL + ",'" & Replace(cmbOperator.Text, "'", "''") & "'"
            If cmbOperator.Text = "Between" Or cmbOperator.Text = "Not Between" Then
                strSQL = strSQL + "," & strValue2
                strSQL = strSQL + "," & strFriendlyValue2
            End If
            strSQL = strSQL + ")"

            ' Remembered so the next Populate_Field preselects this operator.
            strLastOperator = cmbOperator.Text
            Execute_SQL(strSQL, Report_Info)

            ' Build_SQL reads SelectSQL from tblTableSelect in the database, so it runs last,
            ' after Update_TableSelect_SQL has been called for this selection.
            Update_TableSelect_SQL(Report_Info, lngTableSelectID)
            Populate_TableSelect_Form()
            Display_ValueGrid()
            Build_SQL()
            booValueChanged = False
        End If
    End Sub
    ''' <summary>
    ''' Links the open table selection to the report use, replacing any earlier link for the same
    ''' table, so this path leaves one selection per table for each report use.
    ''' </summary>
    Private Sub Check_Report_TableSelect()
        Dim strSQL As String
        strSQL = "Delete from tblReportUseTableSelect where ReportUseID=" & lngReportUseID & " AND TableID=" & lngTableID
        Execute_SQL(strSQL, Report_Info)
        strSQL = "Insert into tblReportuseTableSelect(ReportUseID,TableSelectID,TableID) VALUES(" _
            & lngReportUseID & "," & lngTableSelectID & "," & lngTableID & ")"
        Execute_SQL(strSQL, Report_Info)
    End Sub
    ''' <summary>
    ''' Rebuilds the summary text: required parameter values read from the setup tab's controls,
    ''' then the stored optional selections joined with AND, which are also copied into Report_Info.
    ''' </summary>
    Private Sub Build_SQL()
        ' Both IDs are needed; without them the previous summary and Report_Info stay as they
        ' were.
        If lngReportUseID = 0 Or lngReportID = 0 Then Exit Sub
        strSelectSQL = "" : strFriendlySelectSQL = ""
        Dim strSQL As String
        Dim strSQLAdditions As String = ""
        strFriendlySelectSQL = ""
        Dim strParam As String = ""
        Dim strParam2 As String = ""
        Dim strParamValue As String = ""
        Dim lngCounter As Integer
        If booHasParameters Then
            strSQLAdditions = "Required Selections: " & vbNewLine
            strParam2 = ""
            strParamString = ""
            For lngCounter = 1 To lngMaxParams
                ' Parameter controls are found by the name "PARAMn" & "Value", searching nested
                ' controls; a missing number yields an empty array and adds nothing.
                For Each aController As System.Windows.Forms.Control In TabSetup.Controls.Find("PARAM" & lngCounter & "Value", True)
                    strParamValue = ""
                    If aController.GetType Is GetType(System.Windows.Forms.ComboBox) Or aController.GetType Is GetType(System.Windows.Forms.TextBox) Then
                        strParamValue = aController.Text
                    End If
                    If aController.GetType Is GetType(System.Windows.Forms.DateTimePicker) Then
                        Dim dtmParam As System.Windows.Forms.DateTimePicker = aController
                        ' Assigning the DateTime to a string uses the current culture's default
                        ' date format.
                        strParamValue = dtmParam.Value
                    End If
                    If aController.GetType Is GetType(System.Windows.Forms.CheckBox) Then
                        ' CheckBox.ToString ends with its numeric CheckState, so a trailing 0
                        ' means False and any other digit, including indeterminate, gives True.
                        strParamValue = Strings.Right(aController.ToString, 1)
                        If strParamValue = "0" Then strParamValue = "False" Else strParamValue = "True"
                    End If
                    ' If no label is found, strParam keeps the previous parameter's label, or an
                    ' empty string for the first.
                    For Each aLabel As System.Windows.Forms.Control In TabSetup.Controls.Find("PARAM" & lngCounter & "label", True)
                        strParam = aLabel.Text
                    Next
                    If strParamString > "" Then
                        strParamString = strParamString & vbNewLine
                    End If
                    strParamString = strParamString & strParam & "=" & strParamValue
                Next
            Next
            strSQLAdditions = strSQLAdditions & strParamString
            strParam2 = strSQLAdditions
        End If

        ' CLng(True) is -1, so the last clause is the same for every row: with booSpecificReport
        ' True and booIsStatements False it reads "0=-1 OR 0<>0" and no selections are returned.
        ' Rows with an empty SelectSQL are excluded.
        strSQL = "Select tblTableSelect.SelectSQL, tblTableSelect.FriendlySelectSQL" _
            & " from tblTableSelect inner join tblReportUseTableSelect" _
            & " on tblTableSelect.TableSelectID=tblReportUseTableSelect.TableSelectID" _
            & " where tblReportUseTableSelect.ReportUseID=" & lngReportUseID _
            & " AND tblTableSelect.SelectSQL not like ''" _
            & " and (0=" & CLng(booSpecificReport) & " OR 0<>" & CLng(booIsStatements) & ")"
        dsTableSelectValGrid.Clear()
        Get_Dataset(dsTableSelectValGrid, strSQL, Report_Info)
        Dim row As DataRow
        ' Selections are ANDed in row order: rows A and B give "A AND B".
        For Each row In dsTableSelectValGrid.Tables(0).Rows
            If strSelectSQL > "" Then strSelectSQL = strSelectSQL & " AND "
            If strFriendlySelectSQL > "" Then strFriendlySelectSQL = strFriendlySelectSQL & " AND "
            strSelectSQL = strSelectSQL & row("SelectSQL")
            strFriendlySelectSQL = strFriendlySelectSQL & row("FriendlySelectSQL")
        Next
        Report_Info.SelectSQL = strSelectSQL
        Report_Info.FriendlySelectSQL = strFriendlySelectSQL
        ' The save label and name box appear only when there are optional selections.
        If strFriendlySelectSQL > "" Then
            If strSQLAdditions > "" Then strSQLAdditions = strSQLAdditions & vbNewLine
            strSQLAdditions = strSQLAdditions & "Optional Selections: " & vbNewLine & strFriendlySelectSQL
            lblSaveOptionalParams.Visible = True
            txtReportUseFriendlyName.Visible = True
        Else
            lblSaveOptionalParams.Visible = False
            txtReportUseFriendlyName.Visible = False
        End If
        txtSelections.Text = strSQLAdditions
        Refresh()
    End Sub
    ''' <summary>
    ''' A double-click on a table row records its TableID and opens that table's panel; nothing
    ''' happens without an active row.
    ''' </summary>
    Private Sub DataGridView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If DataGridTables.ActiveRow Is Nothing Then Exit Sub
        lngTableID = DataGridTables.ActiveRow.Cells("TableID").Value
        Populate_Tables_Panel(lngTableID)

    End Sub
    Private Sub DataGridView2_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs)
        Build_SQL()
    End Sub
    ''' <summary>
    ''' Removing a row deletes the report use's link to that TableSelectID before the summary is
    ''' rebuilt.
    ''' </summary>
    Private Sub DataGridView2_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs)
        If DataGridTables.ActiveRow Is Nothing Then Exit Sub
        Dim strSQL As String
        strSQL = "Delete from tblReportUseTableSelect where ReportUseID=" & lngReportUseID & " AND TableSelectID=" & DataGridTables.ActiveRow.Cells("TableSelectID").Value.ToString
        Execute_SQL(strSQL, Report_Info)
        Build_SQL()
    End Sub
    ''' <summary>
    ''' Reloads the field before the stored selection and the summary are refreshed.
    ''' </summary>
    Private Sub cmbTableFields_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Populate_Field()
        Update_TableSelect_SQL(Report_Info, lngTableSelectID)
        Build_SQL()
    End Sub
    ''' <summary>
    ''' The grid layout is saved before the panel is hidden, so the next Display_ValueGrid load
    ''' restores it.
    ''' </summary>
    Private Sub Done_With_Field()
        Grid_Layouts("Save", DataGridField, "Fields")
        pnlField.Visible = False
    End Sub
    Private Sub cmdFieldDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Done_With_Field()
    End Sub
    Private Sub cmdSaveTableSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveTableSelect.Click
        Save_TableSelect()
        Populate_Grid_Combo()
        ' Only statements rebuild the summary here.
        If booIsStatements Then
            Build_SQL()
        End If

    End Sub
    ''' <summary>
    ''' Offers to store a value still waiting in the controls, saves the selection's friendly name,
    ''' restores the table grid and zeroes the open table and selection IDs.
    ''' </summary>
    Private Sub Save_TableSelect()
        If booValueChanged = True Then
            ' And binds tighter than Or: the prompt shows for a visible combo with text, a visible
            ' second combo with text, or either visible date picker.
            If cmbValues.Visible And cmbValues.Text > "" Or cmbValues2.Visible And cmbValues2.Text > "" Or dtmValue.Visible Or dtmValue2.Visible Then
                Dim strString As String
                strString = cmbOperator.Text & " " 'Check to see if valueadd button was pressed... if not, this crap could get confusing

                If cmbValues.Visible Then
                    strString = strString & cmbValues.Text
                    If cmbValues2.Visible Then
                        strString = strString & " AND " & cmbValues2.Text
                    End If
                End If
                If dtmValue.Visible Then
                    strString = strString & dtmValue.Text
                    If dtmValue2.Visible Then
                        strString = strString & " AND " & dtmValue2.Text
                    End If
                End If
                Dim response As MsgBoxResult
                response = MsgBox("Add the current selection? (" & strString & ")", MsgBoxStyle.YesNo, "Optional Selection")
                If response = MsgBoxResult.Yes Then
                    ' Yes runs the Add button's path, so the pending value is stored before the
                    ' name is saved and the IDs are reset.
                    cmdAddValue_Click(cmdAddValue, AcceptButton)
                End If
            End If
        End If
        booValueChanged = False
        Dim strSQL As String
        strSQL = "Update tblTableSelect set FriendlyName='" _
            & Replace(txtFriendlyName.Text, "'", "''") & "' where TableSelectID=" & lngTableSelectID
        strLastOperator = ""
        ' Skipped when no table selection is open.
        If lngTableSelectID > 0 Then Execute_SQL(strSQL, Report_Info)
        Grid_Layouts("Save", DataGridField, "Fields")
        pnlTablestuff.Visible = False
        DataGridTables.Enabled = True
        DataGridTables.Size = TabOptions.Size
        DataGridTables.Visible = True
        Populate_Grid_Combo()
        ' Zeroed last, so every step that uses these IDs must come before.
        lngTableSelectID = 0
        lngTableID = 0
    End Sub

End Class
