Imports Infragistics.Win.UltraWinGrid
Imports System.IO

Partial Public Class frmReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pressing Delete on an active row opens frmClearOptions with labels for that row's field and
    ''' table, then reads udtClearStuff.ClearType after the dialog closes to pick what to delete;
    ''' every path except Cancel regenerates the row's table selection SQL and rebuilds the grid.
    ''' </summary>
    Private Sub DataGridTables_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridTables.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Delete Then
            If DataGridTables.ActiveRow Is Nothing Then
                Exit Sub
            End If
            Dim strSQL As String
            Dim strDeleteTitle As String = "**Not present"
            Try
                ' If the row has no Field cell, or reading it fails, the key press is dropped
                ' without any message.
                strDeleteTitle = DataGridTables.ActiveRow.Cells("Field").Value & " (Field)"
            Catch ex As Exception
                Exit Sub
            End Try
            ' For a row with Field "Name" and Table Name "Orders", the labels are "Name (Field)"
            ' and "Orders(Table)"; the Select Case below matches the dialog's answer against these
            ' exact strings.
            Dim strDeleteTable As String = DataGridTables.ActiveRow.Cells("Table Name").Value & "(Table)"
            Dim lngClear_Type As Long = 1
            Dim lngDeleteType As Long = 1
            Dim udtClearStuff As New frmClearOptions.ClearInfo

            ' lngDeleteType is set to 1 just above, so the dialog always opens in "Single Row"
            ' mode.
            If lngDeleteType = 1 Then
                udtClearStuff.ClearType = "Single Row"
                udtClearStuff.FieldName = strDeleteTitle
                udtClearStuff.TableName = strDeleteTable
            End If
            Dim objClear As New frmClearOptions()
            With objClear
                .ClearStuff = udtClearStuff
                .ShowDialog()
            End With

            Select Case udtClearStuff.ClearType
                Case strDeleteTitle
                    ' The value detail rows for the field are deleted before the field row itself,
                    ' both filtered by the same TableSelectID and FieldID.
                    strSQL = "Delete from tblTableSelectFieldDet where TableSelectID=" & _
                    DataGridTables.ActiveRow.Cells("TableSelectID").Value.ToString & " AND FieldID=" & _
                    DataGridTables.ActiveRow.Cells("FieldID").Value.ToString
                    Execute_SQL(strSQL, Me.Report_Info)

                    strSQL = "Delete from tblTableSelectField where TableSelectID=" & _
                    DataGridTables.ActiveRow.Cells("TableSelectID").Value.ToString & " AND FieldID=" & _
                    DataGridTables.ActiveRow.Cells("FieldID").Value.ToString
                    Execute_SQL(strSQL, Me.Report_Info)
                Case strDeleteTable
                    ' Only unlinks this table selection from the report use; its
                    ' tblTableSelectField rows are not touched.
                    strSQL = "Delete from tblReportUseTableSelect where TableSelectID=" & _
                    DataGridTables.ActiveRow.Cells("TableSelectID").Value.ToString

                    Execute_SQL(strSQL, Me.Report_Info)
                Case "All optional selections"
                    strSQL = "Delete from tblReportUseTableSelect where ReportUseID=" & lngReportUseID
                    Execute_SQL(strSQL, Me.Report_Info)
                Case "Cancel"
                    ' Cancel returns before the refresh, so nothing is rebuilt.
                    Exit Sub
                Case Else
                    MsgBox("Houston we have a problem!")
            End Select
            ' Still reads the active row's TableSelectID after the deletes, so the row must remain
            ' active until the refresh runs.
            Update_TableSelect_SQL(Me.Report_Info, CLng(DataGridTables.ActiveRow.Cells("TableSelectID").Value.ToString))
            Build_SQL()
            Populate_Grid_Combo()
        End If
    End Sub
    Private Sub lblChooseSavedParams_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblChooseSavedParams.Click

    End Sub


    ''' <summary>
    ''' Replaces the current report use's table selections with those of the chosen saved set. It
    ''' deletes them, then copies the saved set's selections in one by one, regenerating each one's
    ''' SQL, and finally rebuilds the report SQL and the grid.
    ''' </summary>
    Private Sub cmdUseSavedParams_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUseSavedParams.Click
        Dim strSQL As String

        ' String comparison with "" makes this true for any non-empty text, so an empty combo does
        ' nothing.
        If cmbSavedOptionalParams.Text > "" Then
            lngReportOptionsID = cmbSavedOptionalParams.SelectedValue
            strSQL = ("Delete from tblReportUseTableSelect where ReportUseID=" & lngReportUseID)
            Execute_SQL(strSQL, Me.Report_Info)
            dsReportOptionsTableSelectUseSaved.Clear()
            ' Group by collapses the many detail rows a saved set may hold for one table selection
            ' into one row, and the >0 filters skip rows without a real table or selection, so
            ' each pair is inserted once.
            strSQL = "Select tblReportOptionsDet.TableSelectID, tblTableSelect.TableID" & _
                " from tblReportOptionsDet inner join tblTableSelect" & _
                " on tblReportOptionsDet.TableSelectID=tblTableSelect.TableSelectID" & _
                " where ReportOptionsID=" & CStr(lngReportOptionsID) & _
                " and tblTableSelect.TableID>0" & _
                " and tblReportOptionsDet.TableSelectID>0" & _
                " Group by tblReportOptionsDet.TableSelectID, tblTableSelect.TableID"

            Get_Dataset(dsReportOptionsTableSelectUseSaved, strSQL, Me.Report_Info)

            For Each TableRow In dsReportOptionsTableSelectUseSaved.Tables(0).Rows
                strSQL = "Insert into tblReportUseTableSelect (ReportUseID,TableSelectID,TableID)" & _
                " values(" & CStr(lngReportUseID) & "," & TableRow("TableSelectID") & "," & TableRow("TableID") & ")"

                Execute_SQL(strSQL, Me.Report_Info)
                Update_TableSelect_SQL(Me.Report_Info, CLng(TableRow("TableSelectID")))

            Next TableRow
            ' Shows the applied set's name; cmdDeleteReportOptionalSelect_Click compares this text
            ' with the combo to see if the applied set is being deleted.
            Me.txtReportUseFriendlyName.Text = cmbSavedOptionalParams.Text

            Build_SQL()
            Populate_Grid_Combo()
        End If
    End Sub
    ''' <summary>
    ''' Returns True, meaning the key is swallowed, for every character code except 48 through 57
    ''' (digits 0-9), 8 (backspace) and 46.
    ''' </summary>
    Private Function TrapKey(ByVal KCode As String) As Boolean
        Dim bKeyCode As Boolean
        Select Case KCode
            Case 48 To 57, 8, 46
                bKeyCode = False
            Case Else
                bKeyCode = True
        End Select
        Return bKeyCode


    End Function
    ''' <summary>
    ''' Has no Handles clause, so it only runs for controls attached to it with AddHandler; setting
    ''' e.Handled to True stops the character from reaching the box.
    ''' </summary>
    Private Sub NumberBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = TrapKey(Asc(e.KeyChar))

    End Sub

    Private Sub RadioButtonPrinterDefault_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonPrinterDefault.Click

    End Sub

    Private Sub cmbReports_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbReports.SelectedIndexChanged
        ' Repopulates only when TabControl1.TabIndex is 4 and a report value is selected; any
        ' exception, including a Nothing SelectedValue, is swallowed.
        If Me.TabControl1.TabIndex = 4 Then
            Try
                If cmbReports.SelectedValue.ToString > "" Then
                    Populate_Report_Grid()
                End If

            Catch ex As Exception

            End Try

        End If


    End Sub

    Private Sub cmbReports_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbReports.SelectedValueChanged
        ' SelectedText is the highlighted text in the combo's edit box, so the grid is only
        ' repopulated when that text is non-blank after trimming.
        If Trim(Me.cmbReports.SelectedText) > "" Then
            Populate_Report_Grid()
        End If
    End Sub

    Private Sub cmbReports_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbReports.SelectionChangeCommitted
        If Trim(Me.cmbReports.SelectedText) > "" Then
            Populate_Report_Grid()
        End If
    End Sub
    ''' <summary>
    ''' Keeps a reference to the page in colRemovedTabs before removing it from TabControl1. A page
    ''' whose Name is already a key makes Add throw, so that page stays on the control and the error
    ''' is swallowed.
    ''' </summary>
    Private Sub Hide_Tab(ByVal TabHide As TabPage)
        Try
            colRemovedTabs.Add(TabHide, TabHide.Name, Nothing, Nothing)
            TabControl1.Controls.Remove(TabHide)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' strCommand is "Load" or "Save"; any other value does nothing. With strName "Tables" the file
    ''' is gstrUserPath\Tables.ugd and holds all layout property categories.
    ''' </summary>
    Public Sub Grid_Layouts(ByVal strCommand As String, ByVal grid1 As UltraGrid, ByVal strName As String)
        Dim istrFile As FileStream
        Dim strFileName As String = ""
        ' Without a name, the parent's Text is used, then the grid's Name if that is empty, and a
        ' non-empty grid Text overrides both.
        If strName = "" Then
            If grid1.Parent IsNot Nothing Then strName = grid1.Parent.Text
            If strName = "" Then strName = grid1.Name
            If grid1.Text <> "" Then strName = grid1.Text
        End If
        If strName = "" Then Exit Sub


        strFileName = gstrUserPath & "\" & strName & ".ugd"
        Select Case strCommand
            Case "Load"
                Try

                    ' Dir returns "" when no file exists, so a grid with no saved layout keeps its
                    ' default layout and no error is shown.
                    If Dir(strFileName) <> "" Then
                        Try
                            istrFile = New FileStream(strFileName, FileMode.Open)
                        Catch exLayoutFail As Exception
                            MsgBox(exLayoutFail.Message & vbCrLf & exLayoutFail.StackTrace)
                            Exit Sub
                        End Try
                        istrFile.Seek(0, SeekOrigin.Begin)
                        grid1.DisplayLayout.Load(istrFile, Infragistics.Win.UltraWinGrid.PropertyCategories.All)
                        istrFile.Close()
                    End If

                Catch ex As Exception
                    MsgBox(ex.Message & vbCrLf & ex.StackTrace)
                    If Not istrFile Is Nothing Then istrFile.Close()
                End Try

                ' Runs after every load attempt, even a failed one, so any alternate row colour
                ' stored in the file is replaced by white.
                grid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = System.Drawing.Color.White
            Case "Save"
                If (Not (grid1.DisplayLayout Is Nothing)) Then
                    Try

                        ' An existing file is emptied first. A file that cannot be opened ends the
                        ' save quietly; errors while writing the layout are swallowed as well.
                        istrFile = New FileStream(strFileName, FileMode.Create)

                    Catch ex As Exception
                        Exit Sub
                    End Try
                    Try


                        grid1.DisplayLayout.Save(istrFile, Infragistics.Win.UltraWinGrid.PropertyCategories.All)
                        istrFile.Close()
                    Catch ex As Exception
                    End Try
                End If
        End Select

    End Sub

    Private Sub DataGridTables_AfterSortChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BandEventArgs) Handles DataGridTables.AfterSortChange
        ' Every sort change writes the layout to Tables.ugd at once, so the next Load with the
        ' name "Tables" restores it.
        Grid_Layouts("Save", Me.DataGridTables, "Tables")

    End Sub

    Private Sub DataGridTables_AfterColRegionSize(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ColScrollRegionEventArgs) Handles DataGridTables.AfterColRegionSize
        Grid_Layouts("Save", Me.DataGridTables, "Tables")

    End Sub
    ''' <summary>
    ''' Unlinks every table selection from the current report use and rebuilds the SQL; callers
    ''' redraw the grid and fields themselves.
    ''' </summary>
    Private Sub Clear_All_Options()
        Dim strSQL As String
        strSQL = ("Delete from tblReportUseTableSelect where ReportUseID=" & lngReportUseID)
        Execute_SQL(strSQL, Me.Report_Info)
        Build_SQL()

    End Sub

    ''' <summary>
    ''' Deletes only the chosen values of the active row's field within lngTableSelectID; unlike the
    ''' Delete key path, the tblTableSelectField row is kept. It then reloads the form, saved
    ''' selections, SQL and value grid in that order.
    ''' </summary>
    Private Sub cmdDeleteValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteValue.Click
        Dim strSql As String
        ' DefaultButton2 makes No the default, so pressing Enter cancels.
        If MsgBox("Are you sure you want to delete all of the selections for " & lblField.Text & " for this report?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical) = MsgBoxResult.No Then Exit Sub
        strSql = "Delete from tblTableSelectFieldDet where TableSelectID=" & lngTableSelectID & _
        " AND FieldID=" & DataGridTables.ActiveRow.Cells("FieldID").Value
        Execute_SQL(strSql, Me.Report_Info)

        Update_TableSelect_SQL(Me.Report_Info, lngTableSelectID)

        Populate_TableSelect_Form()
        Populate_TableSelect_Saved()
        Build_SQL()
        Display_ValueGrid()
    End Sub

    Private Sub cmbOperator_ValueMemberChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOperator.ValueMemberChanged
        booValueChanged = True
    End Sub

    Private Sub dtmValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtmValue.TextChanged
        booValueChanged = True
    End Sub

    Private Sub dtmValue_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtmValue.ValueChanged
        booValueChanged = True
    End Sub

    Private Sub dtmValue2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtmValue2.TextChanged
        booValueChanged = True
    End Sub

    Private Sub dtmValue2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtmValue2.ValueChanged
        booValueChanged = True
    End Sub

    Private Sub cmbValues_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbValues.SelectedIndexChanged
        booValueChanged = True
    End Sub

    Private Sub cmbValues_ValueMemberChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbValues.ValueMemberChanged
        booValueChanged = True
    End Sub

    Private Sub cmbValues2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbValues2.SelectedIndexChanged
        booValueChanged = True
    End Sub

    Private Sub cmbValues2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbValues2.SelectedValueChanged
        booValueChanged = True
    End Sub

    Private Sub cmbValues2_ValueMemberChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbValues2.ValueMemberChanged
        booValueChanged = True
    End Sub

    Private Sub cmdClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearAll.Click
        ' Callers must confirm before this point; the cleared state is then saved through
        ' Save_TableSelect and the friendly name box is emptied.
        If MsgBox("Are you sure you want to clear ALL of the Optional Selections for ALL tables for this report?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical) = MsgBoxResult.No Then Exit Sub
        Clear_All_Options()
        Update_TableSelect_SQL(Me.Report_Info, lngTableSelectID)
        Save_TableSelect()
        Populate_Grid_Combo()
        Me.txtFriendlyName.Text = ""
    End Sub

    Private Sub cmbOperator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOperator.Click
        ' Clicking the operator or changing its value rebuilds the value entry controls for the
        ' selected operator.
        Populate_Value_Controls()
    End Sub

    Private Sub cmbOperator_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOperator.SelectedValueChanged
        Populate_Value_Controls()
    End Sub

    ''' <summary>
    ''' A saved set is never removed from tblReportOptions; its FriendlyName is rewritten with a
    ''' "***" prefix and the list is reloaded. Display_Report_Options only lists names above "**Z",
    ''' and such names fall below that wherever "*" sorts before "Z".
    ''' </summary>
    Private Sub cmdDeleteReportOptionalSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteReportOptionalSelect.Click
        If cmbSavedOptionalParams.Text > "" Then
            If MsgBox("Are you sure you want to delete saved report selection '" & cmbSavedOptionalParams.Text & "'?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical) = MsgBoxResult.No Then Exit Sub
            If Me.txtReportUseFriendlyName.Text = cmbSavedOptionalParams.Text Then
                Me.txtReportUseFriendlyName.Text = ""
            End If
            ' This local hides the field of the same name, so the form's lngReportOptionsID is
            ' unchanged.
            Dim lngReportOptionsID As Long = cmbSavedOptionalParams.SelectedValue
            Dim strSQL As String = "Update tblReportOptions set FriendlyName='***" & Replace(cmbSavedOptionalParams.Text, "'", "''") & "' where ReportOptionsID=" & lngReportOptionsID
            Execute_SQL(strSQL, Me.Report_Info)
            Display_Report_Options()

        End If

    End Sub
    ''' <summary>
    ''' Fills cmbSavedOptionalParams with the report's saved sets in FriendlyName order, skipping
    ''' names at or below "**Z". It hides pnlReportSelectionsUse when no set remains, so the apply
    ''' and delete controls vanish once the last set is deleted.
    ''' </summary>
    Private Sub Display_Report_Options()
        Dim strSQL As String
        strSQL = "Select * from tblReportOptions where ReportID=" & CStr(lngReportID) & " AND FriendlyName>'**Z' order by FriendlyName"

        ' Starts from an empty dataset on each call, so only rows from this query are shown.
        dsReportSavedOptions.Clear()

        Get_Dataset(dsReportSavedOptions, strSQL, Me.Report_Info)

        ' Reads Tables(0), so Get_Dataset must leave at least one table in the dataset even when
        ' the query returns no rows.
        If dsReportSavedOptions.Tables(0).Rows.Count = 0 Then
            pnlReportSelectionsUse.Visible = False
        Else
            With Me.cmbSavedOptionalParams
                .DataSource = dsReportSavedOptions.Tables(0)
                .DisplayMember = "FriendlyName"
                .ValueMember = "ReportOptionsID"
            End With
            pnlReportSelectionsUse.Visible = True
        End If

    End Sub


End Class
