Imports CrystalDecisions.CrystalReports.Engine
Imports Microsoft.VisualBasic.Compatibility
Imports clsReportInterface.modReport
Imports clsReportInterface.modDataHandler


Imports clsReportInterface.Report_Stuff
Imports clsReportInterface.WebDocument_Stuff

Partial Public Class frmReport
    Inherits System.Windows.Forms.Form

    'Dataset used throughout the entire reporting process


    ''' <summary>
    ''' Rebuilds the setup tab from tblReportDet rows whose SortSelect starts with PARAM, ordered by
    ''' the number after those five characters so PARAM10 follows PARAM9 and not PARAM1. Each row
    ''' gets one input at x=180 and a label at x=6, with rows 27 pixels apart starting at 27.
    ''' Because of On Error Resume Next, a failing statement is skipped and the loop goes on, so a
    ''' bad default or combo query leaves that control partly set up instead of stopping the build.
    ''' </summary>
    Private Sub Populate_Setup_tab()
        On Error Resume Next

        Dim datarowReportDetail As DataRow
        Dim strFriendly As String
        Dim chkField As CheckBox
        Dim lblhold As Label
        Dim txtFld As TextBox
        Dim comboField As ComboBox
        Dim datasetComboTemp As DataSet
        Dim datarowParamUsed As DataRow
        Dim pickerdate As DateTimePicker
        Dim Group_Number As Integer
        Dim Working_Prompt_Value As String
        Dim intHoldLeft As Integer
        Dim intHoldTop As Integer
        Dim intTabIndexCount As Integer
        Dim intTextBoxWidth As Integer


        Dim strSQL As String = ""

        lblhold = New Label
        chkField = New CheckBox
        txtFld = New TextBox
        pickerdate = New DateTimePicker
        comboField = New ComboBox


        txtFld = New TextBox
        datasetComboTemp = New DataSet("Required")

        'Clear the old Parameters dataset
        dsParams.Clear()

        'Populate the dataset with the paramters selected
        Get_Dataset(dsParams, "Select * From tblReportDet where ReportID=" & lngReportID & " AND SortSelect like 'PARAM%' order by cast(right(sortselect,len(sortselect)-5) as int)", Report_Info)

        'We want to make sure that we remove all the old Label and TextBoxes as we loop through with a clean slate
        For Group_Number = 1 To lngMaxParams
            Dim ctlFound As Control
            ' Find searches nested controls as well; disposing of a control also removes it from
            ' the tab, so old inputs don't stack under the new ones.
            For Each ctlFound In TabSetup.Controls.Find("PARAM" & Group_Number & "Label", True)
                ctlFound.Dispose()
            Next
        Next

        For Group_Number = 1 To lngMaxParams
            Dim ctlFound As Control
            For Each ctlFound In TabSetup.Controls.Find("PARAM" & Group_Number & "Value", True)
                ctlFound.Dispose()
            Next
        Next

        intHoldTop = 27
        intTabIndexCount = 0
        intHoldLeft = 180

        ' Inputs stretch to the right edge; for example, a tab 600 wide gives 600 - (180 + 5) =
        ' 415.
        intTextBoxWidth = TabSetup.Width - (intHoldLeft + 5) 'take the total width and subtract the box location and 5 for a little extra space on the right

        lngParam = 0

        For Each datarowReportDetail In dsParams.Tables(0).Rows
            '               Here we load in each of the Report_Param values into the FieldName. We first remove the
            '               question mark in front of Report_Param then we set the form text boxes to whatever we read.
            strFriendly = datarowReportDetail("FieldName").ToString
            ' Strips a leading "?" so "?Beg Date" becomes "Beg Date", the name used as
            ' ParameterName in tblReportUseParameter.
            If Strings.Left(strFriendly, 1) = "?" Then
                strFriendly = Strings.Right(strFriendly, Len(strFriendly) - 1)
            End If

            'Now we determine if this particular Parameter has been previously selected or not.
            dsParamUsed.Clear()

            Dim strParamValue As String

            strParamValue = ""

            ' Single quotes in the name are doubled so the name stays inside the SQL string
            ' literal.
            strSQL = "Select * from tblReportUseParameter where ReportUseID=" & lngReportUseID & " AND ParameterName='" & Replace(strFriendly, "'", "''") & "'"
            Get_Dataset(dsParamUsed, strSQL, Report_Info)
            If dsParamUsed.Tables(0).Rows.Count > 0 Then
                ' If several saved rows match, the last one read wins.
                For Each datarowParamUsed In dsParamUsed.Tables(0).Rows
                    strParamValue = datarowParamUsed("ParameterValue")
                Next
            Else
                strParamValue = ""
                ' With no saved value, the definition's DefaultValue is used when it is not empty;
                ' otherwise the value stays empty.
                If datarowReportDetail("DefaultValue") > "" Then
                    strParamValue = datarowReportDetail("DefaultValue")
                End If

            End If

            'We vbChecked for False - vbTrue (we should, as default, only need to see vbTrue instances)
            'failure on part of the programmer to set the comparison to one value would result in a failure here
            'e.g. if a user elects to have a check box value set to True, but then wanted to have it unchecked then it was
            'considered two different occurnences leading to an error.
            If datarowReportDetail("DataType").ToString.ToUpper = "BOOLEAN" Then
                ' Brings saved "True" and "Yes" to "1" so the check box test below has a single
                ' form; any other value, "False" included, leaves the box unchecked.
                If strParamValue = "True" Or strParamValue = "Yes" Then
                    strParamValue = "1"
                End If
            End If

            Select Case datarowReportDetail("DataType").ToString.ToUpper
                Case "BOOLEAN"

                    chkField = New CheckBox()


                    With chkField
                        .Text = ""

                        If strParamValue = "1" Then
                            chkField.Checked = True
                        Else
                            chkField.Checked = False
                        End If


                        ' The name comes from SortSelect in upper case, so "param3" gives
                        ' "PARAM3Value", the name cmdOK_Click searches for.
                        .Name = datarowReportDetail("SortSelect").ToString.ToUpper & "Value"
                        .Location = New Point(intHoldLeft, intHoldTop)
                        ' Tag carries the parameter name without its "?".
                        .Tag = strFriendly
                        .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                        .TabIndex = intTabIndexCount
                    End With
                    Me.TabSetup.Controls.Add(chkField)


                Case "DATE"
                    pickerdate = New DateTimePicker()

                    With pickerdate
                        ' Today is the fallback; a saved string is converted to a date, and if
                        ' that fails the error is skipped and Today stays.
                        .Value = Today()
                        If strParamValue > "" Then
                            .Value = strParamValue
                        End If
                        .Name = datarowReportDetail("SortSelect").ToString.ToUpper & "Value"
                        .Location = New Point(intHoldLeft, intHoldTop)
                        .Tag = strFriendly
                        .TabIndex = intTabIndexCount
                        .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                        .Format = DateTimePickerFormat.Short


                    End With
                    TabSetup.Controls.Add(pickerdate)

                Case "NUMBER", "NUMERIC"
                    txtFld = New TextBox
                    With txtFld
                        .Top = intHoldTop
                        .Left = intHoldLeft
                        .Width = intTextBoxWidth
                        .Name = datarowReportDetail("SortSelect").ToString.ToUpper & "Value"
                        .Tag = strFriendly
                        .TabIndex = intTabIndexCount
                        .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                        If strParamValue > "" Then
                            .Text = strParamValue
                        End If

                        ' Every NUMBER or NUMERIC box gets NumberBox_KeyPress for its key presses.
                        AddHandler txtFld.KeyPress, AddressOf NumberBox_KeyPress
                        If datarowReportDetail("DataType").ToString.ToUpper = "NUMERIC" Then
                        End If
                    End With


                    TabSetup.Controls.Add(txtFld)

                Case "TEXT"
                    ' An empty ComboValue gives a free text box; any other value gives a drop-down
                    ' list.
                    If datarowReportDetail("ComboValue").ToString & "" = "" Then
                        txtFld = New TextBox
                        With txtFld
                            .Top = intHoldTop
                            .Left = intHoldLeft
                            .Name = datarowReportDetail("SortSelect").ToString.ToUpper & "Value"
                            .Tag = strFriendly
                            .TabIndex = intTabIndexCount
                            .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                            .Width = intTextBoxWidth
                            .Text = strParamValue
                        End With
                        TabSetup.Controls.Add(txtFld)

                    Else
                        comboField = New ComboBox
                        With comboField
                            .Top = intHoldTop
                            .Left = intHoldLeft
                            .Name = datarowReportDetail("SortSelect").ToString.ToUpper & "Value"
                            .Tag = strFriendly
                            ' DropDownList limits the user to the listed items.
                            .DropDownStyle = ComboBoxStyle.DropDownList
                            .AutoCompleteMode = AutoCompleteMode.Append
                            .AutoCompleteSource = AutoCompleteSource.ListItems
                            .TabIndex = intTabIndexCount
                            .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                            .Width = intTextBoxWidth


                            ' A ComboValue with no ";" is run as a query and the first column of
                            ' each row becomes an item; with ";" it is a literal list, so "Yes;
                            ' No" gives "Yes" and "No" after trimming.
                            If InStr(datarowReportDetail("ComboValue"), ";") = 0 Then
                                Dim dsTempRequired As DataSet
                                dsTempRequired = New DataSet("TempRequired")
                                dsTempRequired.Clear()
                                Get_Dataset(dsTempRequired, datarowReportDetail("ComboValue").ToString, Report_Info)

                                If Not IsNothing(dsTempRequired) Then
                                    For Each rowTemp As DataRow In dsTempRequired.Tables(0).Rows
                                        comboField.Items.Add(rowTemp.Item(0))
                                    Next
                                End If

                                dsTempRequired.Dispose()
                                dsTempRequired = Nothing
                            Else


                                For Each Working_Prompt_Value In datarowReportDetail("ComboValue").ToString.Split(";")
                                    comboField.Items.Add(Working_Prompt_Value.Trim)
                                Next
                            End If
                            .Text = strParamValue


                        End With
                        TabSetup.Controls.Add(comboField)
                    End If

                Case Else
                    ' An unknown type gets a message and no input, but its label is still added
                    ' and the row position still moves down.
                    MsgBox("Unknown field type - " & datarowReportDetail("DataType").ToString)
            End Select

            lblhold = New Label()
            With lblhold
                .Location = New Point(6, intHoldTop)
                .AutoSize = True
                .Name = datarowReportDetail("SortSelect").ToString.ToUpper & "Label"
                .Text = datarowReportDetail("DisplayName")
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            End With
            TabSetup.Controls.Add(lblhold)

            ' Moves the next row 27 pixels lower: the first at 27, the second at 54, and so on.
            intHoldTop += 27
            intTabIndexCount += 1
        Next

        lblhold = New Label()


        datasetComboTemp.Dispose()

        Refresh()

        ' Marks the tab as built from the current definition.
        booUseCurrentSetup = True
    End Sub
    Private Sub lblReportName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblReportName.Click

    End Sub
    ''' <summary>
    ''' Order matters here: table selections and parameters are saved first, the output mode and
    ''' named options are recorded, Build_SQL runs, and only then is the report processed or the
    ''' statements exported.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Debug_to_Log("Clicked OK to process report", Report_Info)
        Dim intCounter As Integer
        Dim ctrCurrentControl As Control
        Dim strSQL As String
        Dim intPointer As Integer
        ' Saves the grid's table choices first, because later steps read them back from
        ' tblReportUseTableSelect.
        If pnlTablestuff.Visible = True Then
            Save_TableSelect()
        End If


        strSQL = "**Not Used Yet"
        strParamString = ""
        Dim dsTempRequired As DataSet
        dsTempRequired = Nothing

        For intCounter = 1 To lngMaxParams
            For Each ctrCurrentControl In Me.TabSetup.Controls.Find("PARAM" & intCounter & "Value", True)
                If ctrCurrentControl.GetType Is GetType(TextBox) AndAlso ctrCurrentControl.Text.Trim = "" And False Then
                    MsgBox("All required selections must be filled in!")
                    ctrCurrentControl.Focus()
                    Exit Sub
                End If


                If ctrCurrentControl.GetType Is GetType(ComboBox) Then
                    Dim cmbCombo As ComboBox = ctrCurrentControl
                    intPointer = cmbCombo.FindString(cmbCombo.Text)
                    If intPointer = 0 Then


                    End If
                End If

            Next
        Next

        ' With no ReportUseID yet, this looks for an existing saved use by report, user and
        ' machine; the last matching row wins, and any error is swallowed so the ID stays 0.
        If lngReportUseID = 0 Then
            Try
                strSQL = "Select * from tblReportUse where ReportID=" & lngReportID & " AND UserID='" & Replace(Report_Info.UserID, "'", "''") & "' AND MachineName='" & Replace(strMachineName, "'", "''") & "'"
                Try
                    Get_Dataset(dsTempRequired, strSQL, Report_Info)

                    For Each datarowReportUse As DataRow In dsTempRequired.Tables(0).Rows
                        lngReportUseID = datarowReportUse("ReportUseID")
                    Next
                Catch
                End Try
            Catch

            End Try

            'Get the last Report_UseID.
        End If
        'Give this report instance a ReportUseID and save all of the details, see above for details


        Save_Parameters()

        ' lblOutput holds the mode last set by OutputDestination_Changed.
        strOutputType = lblOutput.Text

        ' A new PrintDocument reports the default printer, used when printing without a dialog.
        Dim PDtest = New System.Drawing.Printing.PrintDocument()
        Dim sPrinterName = PDtest.PrinterSettings.PrinterName

        ' The default printer is filled in only when no destination has already been set.
        If strOutputType = "Print No Dialog" And Report_Info.OutputDestination = "" Then
            Report_Info.OutputDestination = sPrinterName
            strOutputDestination = sPrinterName
        End If

        Report_Info.OutputType = strOutputType
        ' strParamString was cleared at the start of this handler.
        Report_Info.Parameters = strParamString

        'If the friendly name txtReportUseFriendlyName visable and populated then - save options
        If txtReportUseFriendlyName.Text > "" And txtReportUseFriendlyName.Visible = True Then
            If lngReportOptionsID = 0 Then
                New_ReportOptionsID()
            End If
            strSQL = "Update tblReportOptions set FriendlyName='" & Replace(txtReportUseFriendlyName.Text, "'", "''") & "' where ReportOptionsID=" & lngReportOptionsID
            Execute_SQL(strSQL, Report_Info)
            strSQL = "Delete from tblReportOptionsDet where ReportOptionsID=" & lngReportOptionsID
            Execute_SQL(strSQL, Report_Info)
            dsReportOptionsTableSelect.Clear()
            strSQL = "Select TableSelectID from tblReportUseTableSelect where ReportUseID=" & lngReportUseID
            Get_Dataset(dsReportOptionsTableSelect, strSQL, Report_Info)
            For Each datarow2 As DataRow In dsReportOptionsTableSelect.Tables(0).Rows
                strSQL = "Insert into tblReportOptionsDet (ReportOptionsID, TableSelectID) Values(" & lngReportOptionsID & "," & datarow2("TableSelectID") & ")"
                Execute_SQL(strSQL, Report_Info)
            Next

        End If


        Build_SQL()


        'Ready to go ahead and process this report

        Debug_to_Log("About to process the report!", Report_Info)
        ' Passes the saved-use key to the report processing that follows.
        Report_Info.ReportUseID = lngReportUseID

        If booHasOptions = True Then
            Grid_Layouts("Save", DataGridTables, "Tables")

        End If

        Me.Cursor = Cursors.WaitCursor

        If booSpecificReport Then
            If IsStatements Then
                Setup_Report(Report_Info)
                Set_Report_Parameters(Report_Info)
                Dim strWebDocDate As String = ""
                ' Builds the date text for the document name; case is ignored in the comparison.
                ' Transaction statements use the Beg Date and End Date parameters, and monthly
                ' ones use EndMth.
                Select Case LCase(Report_Info.ReportName)
                    Case LCase("rptARStatementsCurrent.rpt")

                        strWebDocDate = " as of " & Date.Now.ToShortDateString
                    Case LCase("rptARStatementsByTransaction.rpt")


                        strWebDocDate = " for " & CDate(Parse_Parameter(Report_Info, "Beg Date")).ToShortDateString & " to " & CDate(Parse_Parameter(Report_Info, "End Date")).ToShortDateString
                    Case LCase("rptARStatements.rpt")
                        strWebDocDate = " for " & Parse_Parameter(Report_Info, "EndMth")
                    Case Else
                        ' An unrecognised statement report stops here: the form is disposed of and
                        ' nothing is exported.
                        MsgBox("AR Statements is not set in DSA to a known report. Please contact LANVERO to correct!")
                        Me.Cursor = Cursors.Arrow
                        Me.Dispose()
                        Exit Sub
                End Select
                ' Slashes can't appear in a file name, so dates are written with dashes.
                strWebDocDate = Replace(strWebDocDate, "/", "-")
                Dim strRecordSelection As String
                Dim strStatementAgencyWhere As String
                ' The original formula is kept so each agency filter below is added to it instead
                ' of piling onto the previous agency's filter.
                strRecordSelection = Report_Info.ReportObject.RecordSelectionFormula
                strStatementAgencyWhere = "Where tblAgency.GetStatements=1"
                dsAgencySelect.Clear()
                strSQL = "select tblTableSelect.* from tblReportUseTableSelect inner join tblTableSelect on tblReportUseTableSelect.TableSelectID=tblTableSelect.TableSelectID inner join tblTable on tblTableSelect.TableID=tblTable.TableID where tblReportUseTableSelect.ReportUseID=" & lngReportUseID & " and tblTable.BaseTable='tblAgency'"
                Get_Dataset(dsAgencySelect, strSQL, Report_Info)
                If dsAgencySelect.Tables(0).Rows.Count > 0 Then
                    For Each datarowAgencySelect As DataRow In dsAgencySelect.Tables(0).Rows
                        ' Braces are removed so a report field like {tblAgency.Active}=1 becomes
                        ' SQL tblAgency.Active=1; each table selection adds another AND.
                        strStatementAgencyWhere = strStatementAgencyWhere & " AND  " & Replace(Replace(datarowAgencySelect("SelectSQL"), "{", ""), "}", "")
                    Next
                End If

                'Get rid of credit balance statements, if the ExcludeCreditBalanceStatements parameter is true
                dsCreditBalanceExclude.Clear()

                strSQL = "Select * from tblReportUseParameter where ReportUseID=" & lngReportUseID & " AND ParameterValue='True' AND (ParameterName='Exclude Credit Balance Statements' OR ParameterName='ExcludeCreditBalanceStatements')"
                Get_Dataset(dsCreditBalanceExclude, strSQL, Report_Info)

                If dsCreditBalanceExclude.Tables(0).Rows.Count > 0 Then
                    ' If both exclusions are set, Balance>=0 AND Balance>0 together keep only
                    ' positive balances.
                    strStatementAgencyWhere = strStatementAgencyWhere & " AND tblAgency.Balance>=0 "

                End If

                'Get rid of zero statements, if the ExcludeZeroBalanceStatements parameter is true
                dsZeroBalanceExclude.Clear()

                strSQL = "Select * from tblReportUseParameter where ReportUseID=" & lngReportUseID & " AND ParameterValue='True' AND (ParameterName='Exclude Zero Balance Statements' OR ParameterName='ExcludeZeroBalanceStatements')"
                Get_Dataset(dsZeroBalanceExclude, strSQL, Report_Info)

                If dsZeroBalanceExclude.Tables(0).Rows.Count > 0 Then
                    strStatementAgencyWhere = strStatementAgencyWhere & " AND tblAgency.Balance>0 "

                End If


                dsAgency.Clear()
                ' The inner join with picked-up order counts keeps only agencies that have at
                ' least one order with PickedUp=1.
                strSQL = "Select  tblAgency.AgencyID, tblAgency.AgencyRef, tblAgency.AgencyName from tblAgency " & _
                "inner join (Select AgencyID, count(OrderID) as Qty from tblOrder where PickedUp=1 group by AgencyID) as qryAgencyXOrder on tblAgency.AgencyID=qryAgencyxOrder.AgencyID " & _
                strStatementAgencyWhere & " " & _
                "order by agencyref"
                Get_Dataset(dsAgency, strSQL, Report_Info)
                ' Answering No gives the cursor back and leaves the handler before any export.
                If MsgBox("Are you sure you want to export statements for " & dsAgency.Tables(0).Rows.Count & " agencies?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, vbNullString) = vbNo Then Me.Cursor = Cursors.Arrow : Exit Sub

                Dim wda As New WebDocument_Stuff
                ' One progress step per agency, so the bar ends full when the loop finishes.
                progressBarExport.Maximum = dsAgency.Tables(0).Rows.Count
                progressBarExport.Minimum = 0
                progressBarExport.Value = 0
                progressBarExport.Visible = True

                lblProgress.Text = (dsAgency.Tables(0).Rows.Count & " agencies")
                progressBarExport.Visible = True
                lblProgress.Visible = True
                cmdOK.Enabled = False
                For Each datarowAgency As DataRow In dsAgency.Tables(0).Rows
                    ' Narrows the saved formula to one agency, doubling quotes in AgencyRef; the
                    ' report is refreshed and its parameters set again before exporting.
                    Report_Info.ReportObject.RecordSelectionFormula = strRecordSelection & " AND {tblAgency.AgencyRef}='" & Replace(datarowAgency("AgencyRef"), "'", "''") & "'"
                    Report_Info.ReportObject.Refresh()
                    Set_Report_Parameters(Report_Info)
                    progressBarExport.Value += 1
                    lblProgress.Text = "Now exporting " & datarowAgency("AgencyRef") & " - " & datarowAgency("AgencyName") & " (" & progressBarExport.Value & "/" & dsAgency.Tables(0).Rows.Count & ")"
                    ' The path is the same for every agency, so each PDF overwrites the one before
                    ' it after that one has been filed.
                    Dim strFilePathPDF As String = gstrUserPath & "\Statement " & strWebDocDate & ".PDF"
                    ' The nested Try blocks tell an export failure apart from a filing failure;
                    ' either way a message is shown and the loop moves to the next agency.
                    Try
                        Report_Info.ReportObject.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, strFilePathPDF)
                        Try
                            wda.WebDocumentType = ("Statement")
                            wda.EntityRef = ("Statement " & strWebDocDate)
                            wda.EntityID = (datarowAgency("AgencyID"))
                            wda.EntityType = ("Agency")
                            wda.FileName = (strFilePathPDF)
                            wda.FileType = ("Adobe Acrobat")
                            wda.Report_Info = (Report_Info)
                            wda.Comment = ("")
                            wda.WebDocumentID = (0)
                            Write_File_To_DB(wda)
                        Catch ex As Exception
                            MsgBox("Exported to " & strFilePathPDF & ", but failed writing to database")
                        End Try
                    Catch ex As Exception
                        MsgBox("Can't export to " & strFilePathPDF)
                    End Try
                Next
                Me.Cursor = Cursors.Arrow
                ' The form is disposed of once every agency has been handled.
                Me.Dispose()
            Else
                ' Other specific reports take their SQL from SpecificReport_Info instead of from
                ' the setup tab.
                strSelectSQL = SpecificReport_Info.SelectSQL
                strFriendlySelectSQL = SpecificReport_Info.FriendlySelectSQL

                Report_Info.SelectSQL = strSelectSQL
                Report_Info.FriendlySelectSQL = strFriendlySelectSQL
                Process_Report(Report_Info, True)
                Me.Dispose()
            End If

        Else
            ' General reports show their options before processing.
            Display_Report_Options()
            Process_Report(Report_Info, True)
        End If
        Me.Cursor = Cursors.Arrow

        ' The copy count is read only after processing.
        If Not String.IsNullOrEmpty(txtCopies.Text) Then
            intCopies = CInt(txtCopies.Text)
        End If

    End Sub

    Private Sub RadioButtonWindow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonWindow.Click
        OutputDestination_Changed("Preview")

    End Sub

    ''' <summary>
    ''' Records the mode in Report_Info and in lblOutput, and captions the OK button with its first
    ''' word, so "Print No Dialog" gives "Print" and "Preview" stays "Preview".
    ''' </summary>
    Private Sub OutputDestination_Changed(ByVal strOutputType As String)
        Report_Info.OutputType = strOutputType
        cmdOK.Text = Trim(strOutputType.Split(" ")(0))
        lblOutput.Text = strOutputType
    End Sub

    Private Sub RadioButtonPrinterDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonPrinterDefault.Click
        ' Default-printer mode; cmdOK_Click fills in the printer name if no destination is set.
        OutputDestination_Changed("Print No Dialog")

    End Sub

    Private Sub RadioButtonPrinterSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonPrinterSel.Click
        OutputDestination_Changed("Print with Dialog")

    End Sub

    Private Sub RadioButtonExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonExport.Click
        OutputDestination_Changed("Export")

    End Sub

End Class
