Partial Public Class frmReport
    Inherits System.Windows.Forms.Form

#Region "Declarations"
    'Datasets
#End Region

    Private Sub Find_ReportUseID()
        'Finds the ReportUseID if it is there. Creates a new one otherwise

        lngReportUseID = 0
        Dim strSQL As String
Find_Use:
        ' Takes only the newest use row for this report, user and machine, ordered by LastRun.
        ' Single quotes in text values are doubled so they can sit inside the SQL string literals.
        strSQL = "Select top 1 ReportUseID, LastRun from tblReportUse where ReportID=" & lngReportID & " AND UserID='" & Replace(Report_Info.UserID, "'", "''") & "' AND MachineName='" & Replace(strMachineName, "'", "''") & "' Order by LastRun Desc"

        Try

            dsReportUseTest.Clear()
            Get_Dataset(dsReportUseTest, strSQL, Report_Info)
            ' When no row exists, one is inserted and control jumps back to Find_Use, so the same
            ' select now returns the new row's ReportUseID.
            If dsReportUseTest.Tables(0).Rows.Count = 0 Then
                Try
                    strSQL = "Insert into tblReportUse (ReportID,UserID,MachineName) VALUES(" & lngReportID & ",'" & Replace(Report_Info.UserID, "'", "''") & "','" & Replace(strMachineName, "'", "''") & "')"
                    Execute_SQL(strSQL, Report_Info)
                    GoTo Find_Use
                Catch ex As Exception
                    MsgBox("Unable to write report use info - " & strSQL)
                    Exit Sub
                End Try
            End If

            Dim dr As DataRow
            For Each dr In dsReportUseTest.Tables(0).Rows

                lngReportUseID = dr("ReportUseID")
                ' A null LastRun, or one before 1990/01/01, counts as never run. For example,
                ' 1989/12/31 gives False and 2001/05/03 gives True.
                If Not IsDBNull(dr("LastRun")) AndAlso dr("LastRun") >= CDate("1990/01/01") Then
                    booPreviousReportRun = True
                Else
                    booPreviousReportRun = False
                End If

            Next
        Catch ex As Exception
            MsgBox("Unable to read report use info - " & strSQL)
        End Try
    End Sub
    Private Sub New_ReportOptionsID()
        'Creates a new ReportOptionsID and finds it

        Dim strSQL As String

        ' Inserts the row first, then reads it back. The new ID is found as the newest row for
        ' this report, user and machine, ordered by Created.
        strSQL = "Insert into tblReportOptions (ReportID,UserID,MachineName) VALUES(" & lngReportID & ",'" & Replace(Report_Info.UserID, "'", "''") & "','" & Replace(strMachineName, "'", "''") & "')"
        Execute_SQL(strSQL, Report_Info)

        strSQL = "Select top 1 ReportOptionsID from tblReportOptions where ReportID=" & lngReportID & " AND UserID='" & Replace(Report_Info.UserID, "'", "''") & "' AND MachineName='" & Replace(strMachineName, "'", "''") & "' Order by Created Desc"

        dsReportOptionsTest.Clear()
        Try
            Get_Dataset(dsReportOptionsTest, strSQL, Report_Info)

            Dim dr As DataRow
            For Each dr In dsReportOptionsTest.Tables(0).Rows

                ' With "top 1" there is at most one row, so this takes the ID of the most recent
                ' options row. lngReportOptionsID keeps its old value if no row comes back.
                lngReportOptionsID = dr("ReportOptionsID")
            Next
        Catch ex As Exception
            MsgBox("Unable to read report options info - " & strSQL)
        End Try

    End Sub
    Private Sub Save_Parameters()
        'Saves the selected parameters to tblReportOptionsParameter

        Debug_to_Log("Saving parameters", Report_Info)

        Dim strSQL As String
        Dim strParamTest As String
        Dim strParamValue As String
        strParamTest = ""
        strParamValue = ""

        If lngReportUseID = 0 Then
            Debug_to_Log("Waah! No lngReportUse", Report_Info)
            Exit Sub
        End If

        ' Rebuilt from empty on every save so only the values now on the form are sent.
        strParamString = ""
        Dim i As Integer
        For i = 1 To lngMaxParams
            ' Searches TabSetup and all its child controls for controls named PARAM1Value,
            ' PARAM2Value and so on, up to lngMaxParams. Each control's Tag holds the parameter
            ' name.
            Dim ctrFound() As Control = TabSetup.Controls.Find("PARAM" & i & "Value", True)
            Dim ctrParam As Control
            For Each ctrParam In ctrFound
                strParamValue = ""
                If ctrParam.GetType Is GetType(System.Windows.Forms.ComboBox) Or ctrParam.GetType Is GetType(System.Windows.Forms.TextBox) Then
                    strParamValue = ctrParam.Text
                End If
                If ctrParam.GetType Is GetType(System.Windows.Forms.DateTimePicker) Then
                    ' Passes the picker's text through CDate before storing it as the string
                    ' value.
                    strParamValue = CDate(ctrParam.Text)
                End If
                If ctrParam.GetType Is GetType(System.Windows.Forms.CheckBox) Then
                    ' Takes the last character of the check box's ToString text. A "0" is stored
                    ' as False and any other character as True.
                    strParamValue = Microsoft.VisualBasic.Right(ctrParam.ToString, 1)
                    If strParamValue = "0" Then
                        strParamValue = "False"
                    Else
                        strParamValue = "True"
                    End If
                End If

                ' The separator goes in only once the string is non-empty, so it never starts with
                ' Chr(255).
                If strParamString > "" Then
                    strParamString = strParamString & Chr(255)
                End If
                strParamString = strParamString & ctrParam.Tag & "=" & strParamValue
                dsParamTest.Clear()
                ' An insert is prepared by default. The select that follows checks whether this
                ' ReportUseID already has a row for the parameter name, and if so the insert is
                ' swapped for an update. This keeps one row per name.
                strSQL = "Insert into tblReportUseParameter (ReportUseID,ParameterName,ParameterValue) VALUES(" & lngReportUseID & ",'" & Replace(ctrParam.Tag, "'", "''") & "','" & Replace(strParamValue, "'", "''") & "')"
                strParamTest = "Select * from tblReportUseParameter  where ReportUseID=" & lngReportUseID & " AND ParameterName='" & Replace(ctrParam.Tag, "'", "''") & "'"
                Get_Dataset(dsParamTest, strParamTest, Report_Info)

                If dsParamTest.Tables(0).Rows.Count > 0 Then
                    strSQL = "Update tblReportUseParameter set ParameterValue='" & Replace(strParamValue, "'", "''") & "' where ReportUseID=" & lngReportUseID & " AND ParameterName='" & Replace(ctrParam.Tag, "'", "''") & "'"
                End If
                Try
                    ' A failed insert or update is swallowed, so the loop goes on with the
                    ' remaining parameters.
                    Execute_SQL(strSQL, Report_Info)
                Catch ex As Exception

                End Try
            Next

        Next

        strParameters = strParamString

        ' The timestamp and friendly name are written to every tblReportUse row for this report,
        ' user and machine, not only the row with lngReportUseID.
        strSQL = "Update tblReportUse set LastRun=" & SQLDate(Now(), True) & ", FriendlyName='" & Replace(txtReportUseFriendlyName.Text, "'", "''") & "' where ReportID=" & lngReportID & " AND UserID='" & Replace(Report_Info.UserID, "'", "''") & "' AND MachineName='" & Replace(strMachineName, "'", "''") & "'"
        Execute_SQL(strSQL, Report_Info)

        ' Report_Info carries the parameter string and report name onward. A blank report name is
        ' still passed after the warning.
        Report_Info.Parameters = strParameters

        If strReportName = "" Then
            MsgBox("Report Name not set!")
        End If
        Report_Info.ReportName = strReportName


    End Sub
    Private Sub cmdMyReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMyReports.Click
        If Not booInMyReports Then

            Dim strSQL As String
            ' Appending "" turns a null FileName or Description cell into an empty string before
            ' quotes are doubled. The report's ID, file name and description come from the active
            ' grid row.
            strSQL = "Insert into tblMyReports (ReportID, FileName,UserName,Description) Values(" & lngReportID & ",'" & Replace(DataGridReports.ActiveRow.Cells("FileName").Value & "", "'", "''") & "','" & Replace(Report_Info.UserID, "'", "''") & "','" & Replace(DataGridReports.ActiveRow.Cells("Description").Value & "", "'", "''") & "')"
            Execute_SQL(strSQL, Report_Info)

            MsgBox(DataGridReports.ActiveRow.Cells("Description").Value & " Added to MyReports!")
            booInMyReports = True
            cmdMyReports.Text = "Remove Report from MyReports"
        Else

            Dim strSQL As String
            ' Removal matches on FileName and UserName, so every tblMyReports row for that file
            ' and user goes, whatever its ReportID.
            strSQL = "Delete from tblMyReports where FileName='" & Replace(DataGridReports.ActiveRow.Cells("FileName").Value & "", "'", "''") & "' AND UserName='" & Replace(Report_Info.UserID, "'", "''") & "'"
            Execute_SQL(strSQL, Report_Info)

            MsgBox(DataGridReports.ActiveRow.Cells("Description").Value & " Removed from MyReports!")
            booInMyReports = False

            'If we are in MyReports then we need to remove this report
            If cmbReports.Text = "**My Reports" Then
                ' While the grid shows My Reports, the combo is moved to the removed report's own
                ' group and the grid is reloaded from that group.
                cmbReports.SelectedValue = DataGridReports.ActiveRow.Cells("ReportGroup").Value.ToString
                'Re-populate the grid
                dsMyReports.Clear()
                Dim strSQL2 As String
                strSQL2 = "Select * From tblReport where ReportGroup='" & Replace(cmbReports.SelectedValue, "'", "''") & "'"
                If cmbReports.SelectedValue = "**My Reports" Then
                    strSQL2 = "Select Distinct tblReport.* from tblReport inner join tblMyReports on tblReport.FileName=tblMyReports.FileName where tblMyReports.UserName='" & Replace(Report_Info.UserID, "'", "''") & "'"
                End If
                ' When booSpecificReport is set and ReportID is positive, the grid is limited to
                ' that single report, overriding the group query.
                If booSpecificReport And ReportID > 0 Then
                    strSQL2 = "Select * from tblReport where ReportID=" & ReportID
                End If
                Get_Dataset(dsMyReports, strSQL2, Report_Info)

                DataGridReports.DataSource = dsMyReports.Tables(0)
                Dim intX2 As Integer
                Dim strTemp2 As String
                ' Header captions are compared in lower case. Every column except description,
                ' comment and filename is hidden.
                For intX2 = 0 To DataGridReports.DisplayLayout.Bands(0).Columns.Count - 1
                    strTemp2 = DataGridReports.DisplayLayout.Bands(0).Columns(intX2).Header.Caption.ToLower
                    If Not ((strTemp2 = "description") Or (strTemp2 = "comment") Or (strTemp2 = "filename")) Then
                        DataGridReports.DisplayLayout.Bands(0).Columns(intX2).Hidden = True
                    End If
                Next
                'No fliter
            End If
            Dim DR As Infragistics.Win.UltraWinGrid.UltraGridRow
            ' Re-selects the row for the current report after the grid may have been reloaded, so
            ' ActiveRow points at the same report again.
            For Each DR In DataGridReports.Rows
                If DR.Cells("ReportID").Value = lngReportID Then
                    DR.Activate()
                End If
            Next
            cmdMyReports.Text = "Save Report to MyReports"
        End If
    End Sub
    Private Sub Check_For_Options(ByVal strTableName As String)
        Dim strSQL As String
        'See if we have a table that has options...
        strSQL = "Select distinct tblTable.* from tblTable inner join tblTableField on tblTable.TableID=tblTableField.TableID where BaseTable='" & Replace(strTableName, "'", "''") & "' Order by tblTable.FriendlyName"
        dsTable.Clear()

        Debug_to_Log(strTableName & " is being checked!", Report_Info)
        Get_Dataset(dsTable, strSQL, Report_Info)
        If dsTable.Tables(0).Rows.Count > 0 Then
            'Yes we do have something...
            Debug_to_Log("We found something", Report_Info)
            booHasOptions = True

            ' Write in any records

            Dim dr As DataRow
            For Each dr In dsTable.Tables(0).Rows
                ' Ensures exactly one tblReportUseTable row per table for this use. Rows already
                ' present are left alone, so running again adds nothing twice.
                strSQL = "Select TableID from tblReportUseTable where ReportUseID=" & lngReportUseID & " AND ReportID=" & lngReportID & " AND TableID=" & dr("TableID")
                dsTableTest.Clear()
                Get_Dataset(dsTableTest, strSQL, Report_Info)
                Debug_to_Log("Tested " & strSQL & " - it has " & dsTableTest.Tables(0).Rows.Count & " rows", Report_Info)
                If dsTableTest.Tables(0).Rows.Count < 1 Then
                    strSQL = "Insert into tblReportUseTable(ReportUseID,ReportID,TableID) values(" & lngReportUseID & "," & lngReportID & "," & dr("TableID") & ")"
                    Execute_SQL(strSQL, Report_Info)
                    Debug_to_Log("Wrote table " & strTableName & " to work file. SQL is '" & strSQL & "'", Report_Info)
                Else
                    Debug_to_Log(strTableName & " does not need to be written!", Report_Info)
                End If


            Next
            'Add back in the Options Tab
            If TabControl1.TabPages("TabOptions") Is Nothing Then
                TabControl1.Controls.Add(colRemovedTabs("TabOptions"))
                colRemovedTabs.Remove("TabOptions")
            End If
        End If
        Debug_to_Log("BooHasOptions=" & booHasOptions, Report_Info)

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub Populate_Tables_Panel(ByVal TableID As Long)
        Debug_to_Log("Populating tables panel...", Report_Info)
        pnlTablestuff.Visible = True
        ' The tables grid stays disabled while the panel is filled.
        DataGridTables.Enabled = False
        cmbTableSelectSaved.Text = ""
        txtFriendlyName.Text = ""

        Dim strSQL As String

        ' Stored in the field because Populate_TableSelect_Form and Build_SQL work from the form
        ' state rather than from this argument.
        lngTableID = TableID
        strSQL = "Select TableFieldID, FriendlyName from tblTableField where TableID=" & lngTableID & " Order by FriendlyName"

        'See if we have already opened the Table Select first

        strSQL = "Select top 1 tblReportUseTableSelect.TableSelectID from tblReportUseTableSelect inner join tblTableSelect on tblReportUseTableSelect.ReportUseID=" & lngReportUseID & " AND tblReportUseTableSelect.TableSelectID = tblTableSelect.TableSelectID inner join tblTable on tblTableSelect.TableID=tblTable.TableID AND tblTable.TableID=" & lngTableID & ""
        dsTableSelectPopTables.Clear()
        Get_Dataset(dsTableSelectPopTables, strSQL, Report_Info)
        If dsTableSelectPopTables Is Nothing Then
        ElseIf dsTableSelectPopTables.Tables(0).Rows.Count > 0 Then

            Dim dr As Object
            For Each dr In dsTableSelectPopTables.Tables(0).Rows
                lngTableSelectID = dr("TableSelectID")
                Update_TableSelect_SQL(Report_Info, lngTableSelectID)
                Populate_TableSelect_Form()
                Build_SQL()
                Check_Field_Panel()
            Next
        End If

        'Now populate the dropdown list of available table selects

        strSQL = "Select top 1 TableID,friendlyName from tblTable where TableID=" & lngTableID
        dsTableSelectPopTables = Nothing
        Get_Dataset(dsTableSelectPopTables, strSQL, Report_Info)
        If dsTableSelectPopTables Is Nothing Then
        Else
            Dim dr As Object
            For Each dr In dsTableSelectPopTables.Tables(0).Rows
                'Fill the textbox with the table name
                strTableFriendlyName = dr("FriendlyName")

            Next
        End If

        'New method to build drop down for tblSelects...
        dsTableSelectionAll.Clear()
        ' Lists selections for this table that are public or owned by the user, keeping only names
        ' that sort after "**Z". For example, "Sales" is kept, while "**Temp" sorts below "**Z"
        ' and is left out.
        strSQL = "Select TableSelectID, FriendlyName from tblTableSelect where TableID=" & TableID & " AND FriendlyName>'**Z' and (Private=0 or UserID='" & Replace(Report_Info.UserID, "'", "''") & "') order by FriendlyName"
        Get_Dataset(dsTableSelectionAll, strSQL, Report_Info)

        With cmbTableSelect
            .DataSource = dsTableSelectionAll.Tables(0)
            .DisplayMember = "FriendlyName"
            .ValueMember = "TableSelectID"
        End With
        ' The save panel and form only appear when at least one saved selection can be offered.
        If dsTableSelectionAll.Tables(0).Rows.Count > 0 Then
            pnlTableSaveStuff.Visible = True
            Populate_TableSelect_Form()
        Else
            pnlTableSaveStuff.Visible = False
        End If


    End Sub
    ''' <summary>
    ''' Fills the name panel for lngTableSelectID and matches the dropdown to it.
    ''' Populate_TableSelect_Saved and Check_Field_Panel then run every time, whatever path was
    ''' taken.
    ''' </summary>
    Private Sub Populate_TableSelect_Form()

        Dim strSQL As String
        Debug_to_Log("Populating tableselect form", Report_Info)

        txtFriendlyName.Text = ""
        pnlNameToSave.Visible = False

        ' Zero means no selection is open, so only the empty name panel is shown.
        If lngTableSelectID > 0 Then

            'See if we have already opened the Table Select first

            dsTableSelect.Clear()
            strSQL = "Select * from tblTableSelect where TableSelectID=" & lngTableSelectID
            Get_Dataset(dsTableSelect, strSQL, Report_Info)

            If dsTableSelect.Tables(0).Rows.Count > 0 Then
                'Show Save Table Select button already opened
                Dim dr As Object
                For Each dr In dsTableSelect.Tables(0).Rows
                    ' Names that do not sort after "**Z" are treated as unnamed, using the same
                    ' rule as the dropdown query, and the box is left blank.
                    If dr("FriendlyName") > "**Z" Then
                        txtFriendlyName.Text = dr("FriendlyName")
                    Else
                        txtFriendlyName.Text = ""
                    End If
                    pnlNameToSave.Visible = True
                    Dim intX As Integer
                    With cmbTableSelect
                        For intX = 0 To .Items.Count - 1
                            ' Column 0 of each dropdown item is TableSelectID, from the query that
                            ' filled the list. Both sides are compared as text.
                            If CStr(.Items(intX)(0)).Trim = CStr(lngTableSelectID) Then
                                ' found it 
                                .SelectedIndex = intX
                                Exit For
                            End If
                        Next
                        ' A VB For loop that runs to the end leaves intX at Items.Count. Reaching
                        ' that value therefore means no item matched, and the selection is
                        ' cleared.
                        If intX >= .Items.Count Then
                            ' not found, so clear the selection
                            .SelectedIndex = -1
                        End If
                    End With
                Next
            Else
                pnlNameToSave.Visible = True

            End If
        Else
            pnlNameToSave.Visible = True
        End If

        Populate_TableSelect_Saved()
        Check_Field_Panel()

    End Sub


End Class
