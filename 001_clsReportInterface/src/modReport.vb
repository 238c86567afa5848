''' <summary>
''' Finds a report file, copies it under a unique name into a per-user folder, loads it into a
''' Crystal ReportDocument, points its tables and subreports at the database from a connection
''' string, adds selection formulas and parameter values, then prints, views or exports it.
''' Process_Report drives the run: it restores the base formula that Load_The_Report captured,
''' optionally reloads, then runs Setup_Report and Set_Report_Parameters before dispatching on
''' OutputType. Every step shares one Report_Stuff passed ByRef, whose ReportObject loading may
''' replace. Other routines rebuild stored selection criteria, register missing report parameters,
''' and archive per-row PDF exports as database blobs.
''' </summary>
Module modReport
    ''' <summary>
    ''' Returns the full path of a fresh copy of the named report, or an empty value when nothing
    ''' could be copied; Load_The_Report reads any empty result as failure. The custom location is
    ''' tried before the standard one, and old .rpt copies in the temp and per-user folders are
    ''' deleted first. Each call leaves a new copy behind, which a later call's cleanup deletes once
    ''' it is no longer locked.
    ''' </summary>
    Public Function Get_Report_Full_Path(ByVal Report_Info As Report_Stuff, _
                                         ByVal strReportName As String) As Object
        ' Every failure path leaves this empty string, so the caller gets "" rather than a path;
        ' the early exit below returns before this is assigned and so yields Nothing, which VB
        ' string comparison also treats as "".
        Dim strReportPath As Object = ""
        Dim strBareName As String = "rpt"
        Dim strTempName As String
        Dim strMyFolder As String
        Dim ex As Exception
        ' A new GUID per call gives each copy a distinct name, "rpt" followed by the GUID text and
        ' ".rpt", so a copy never lands on an earlier copy that a loaded report may still hold
        ' open.
        Dim objGUID As Guid = Guid.NewGuid()

        strTempName = strBareName & objGUID.ToString() & ".rpt"

        ' The per-user folder is APPDATA\company\assembly\UserID with a trailing backslash so file
        ' names can be appended directly. Nothing here creates it; if it is missing, the cleanup's
        ' folder listing and the later File.Copy throw and are swallowed, so the result stays
        ' empty.
        strMyFolder = Environ("APPDATA") & "\" & My.Application.Info.CompanyName & "\" & My.Application.Info.AssemblyName & "\" & Report_Info.UserID & "\"
        ' Both the report name and the standard ReportLocation must be non-empty, even when the
        ' file would be found in CustomReportLocation; the exit happens before any file is
        ' touched.
        If strReportName = "" _
        Or Report_Info.ReportLocation = "" Then
            Exit Function
        End If

        Try
            Try
                ' Clears read-only or other attributes on an existing copy with the plain report
                ' name so the Delete below can remove it; the inner Catch keeps a missing file
                ' from skipping the cleanup that follows.
                System.IO.File.SetAttributes(strMyFolder & strReportName, IO.FileAttributes.Normal)
            Catch ex
            End Try

            'Kill off as many old report copies as we can 
            Kill_Temp_Rpt(System.IO.Path.GetTempPath(), "*.rpt")
            ' The per-user folder is cleaned after the system temp folder. Kill_Temp_Rpt ignores
            ' files it cannot delete, so copies still locked by open reports survive; if either
            ' folder cannot be listed, the exception reaches the outer Catch and the Delete below
            ' is skipped.
            Kill_Temp_Rpt(strMyFolder, "*.rpt")
            ' DoEvents lets the UI process pending messages between the deletions and the copy.
            Application.DoEvents()

            'Now delete the one we want
            System.IO.File.Delete(strMyFolder & strReportName)
        Catch ex
        End Try

        ' The custom location wins whenever the file exists there; the standard ReportLocation is
        ' consulted only in the Else branch, so a failed copy from the custom folder does not fall
        ' back to the standard one.
        If My.Computer.FileSystem.FileExists(Report_Info.CustomReportLocation _
            & "\" _
            & strReportName) Then
            Try
                System.IO.File.Copy(Report_Info.CustomReportLocation _
            & "\" _
            & strReportName, strMyFolder & strTempName)
                ' File.Copy carries the source's attributes over, so a read-only source gives a
                ' read-only copy; resetting to Normal lets a later cleanup delete it.
                System.IO.File.SetAttributes(strMyFolder & strTempName, IO.FileAttributes.Normal)
                ' The path is assigned only after both the copy and the attribute change succeed;
                ' any exception in between leaves the empty result.
                strReportPath = strMyFolder & strTempName
            Catch ex

            End Try
        Else


            ' Same copy steps as above, used only when the custom location lacks the file; if
            ' neither location has it, the result stays empty.
            If My.Computer.FileSystem.FileExists(Report_Info.ReportLocation _
                & "\" _
                & strReportName) Then
                Try
                    System.IO.File.Copy(Report_Info.ReportLocation _
               & "\" _
                & strReportName, strMyFolder & strTempName)
                    System.IO.File.SetAttributes(strMyFolder & strTempName, IO.FileAttributes.Normal)
                    strReportPath = strMyFolder & strTempName
                Catch ex

                End Try
            End If
        End If

        ' Returned as an Object holding either the copy's full path or "".
        Get_Report_Full_Path = strReportPath
    End Function

    ''' <summary>
    ''' Runs one complete report job. Report_Info is ByRef because Load_The_Report may put a new
    ''' ReportDocument into ReportObject. The order is formula reset, optional reload, Setup_Report,
    ''' parameters, then output; "Initial Load" stops after setup without output or confirmation,
    ''' and a successful disk export returns before the confirmation message.
    ''' </summary>
    Public Sub Process_Report(ByRef Report_Info As Report_Stuff, ByVal DoReLoad As Boolean)
        Debug_to_Log("About to process the report in Process_Report", Report_Info)
        ' Only one application name gets a preprocessing step, and it runs before the formula
        ' reset and any reload.
        Select Case Report_Info.Application
            Case "Daldatec"
                'Add Eligible Orders for batch to report
                Debug_to_Log("Preprocessing report", Report_Info)
                DaldatecReport.Preprocess_Daldatec(Report_Info)
            Case Else

        End Select
        Dim prnDoc As System.Drawing.Printing.PrintDocument
        Dim prnDialog As System.Windows.Forms.PrintDialog
        Dim ParamDef As CrystalDecisions.CrystalReports.Engine.ParameterFieldDefinition
        Dim ParamDefs As CrystalDecisions.CrystalReports.Engine.ParameterFieldDefinitions
        Dim ParamDiscreteValue As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim ParamValues As CrystalDecisions.Shared.ParameterValues
        Dim ex As Exception
        Dim intCopy As Integer
        Dim intParamCount As Integer
        Dim strParameters As String
        Debug_to_Log("Beginning processing report", Report_Info)
        Debug_to_Log("Record Selection Formula was " & Report_Info.ReportObject.RecordSelectionFormula, Report_Info)
        ' Restores the formula captured when the report was loaded. Setup_Report appends its
        ' criteria with AND, so without this reset a second run on the same object would give
        ' "base AND criteria AND criteria".
        Report_Info.ReportObject.RecordSelectionFormula = Report_Info.BaseReportSelectSQL
        Debug_to_Log("Record Selection Formula reset to " & Report_Info.ReportObject.RecordSelectionFormula, Report_Info)

        Debug_to_Log("Loading report for Process_Report...", Report_Info)
        ' With DoReLoad set, Load_The_Report replaces ReportObject and recaptures
        ' BaseReportSelectSQL, so the reset above touched only the old object and the new one
        ' starts from the file's own formula.
        If DoReLoad Then
            Load_The_Report(Report_Info)
        End If
        Application.DoEvents()

        Debug_to_Log("Starting with Report Selection Formula=" & Report_Info.ReportObject.RecordSelectionFormula, Report_Info)
        ' Setup_Report sets connections, subreport criteria, the combined selection formula and
        ' the summary fields, and calls Set_Report_Parameters after its first Refresh; the call on
        ' the next line applies the parameters again after Setup_Report's final Refresh.
        Setup_Report(Report_Info)
        Application.DoEvents()
        Set_Report_Parameters(Report_Info)
        Debug_to_Log("Finishing with " & Report_Info.ReportObject.RecordSelectionFormula, Report_Info)
        Debug_to_Log("Running report with Record Selection Formula " & Report_Info.ReportObject.RecordSelectionFormula, Report_Info)

        strParameters = Report_Info.Parameters
        ParamDefs = Report_Info.ReportObject.DataDefinition.ParameterFields
        intParamCount = Report_Info.ReportObject.DataDefinition.ParameterFields.Count
        If intParamCount = 1 Then
            If InStr(Report_Info.ReportObject.DataDefinition.ParameterFields(0).ParameterFieldName, ".", CompareMethod.Text) > 0 Then
                intParamCount = 0
            End If
        End If
        Debug_to_Log("About to process the report in with record selection '" & Report_Info.ReportObject.RecordSelectionFormula & "'", Report_Info)
        Application.DoEvents()
        ' OutputType picks the destination; any value other than the four named ones, including an
        ' empty one, falls to the on-screen viewer.
        Select Case Report_Info.OutputType
            Case "Print with Dialog"
                Debug_to_Log("Printing Report with Dialog", Report_Info)
                Application.DoEvents()
                prnDialog = New System.Windows.Forms.PrintDialog
                ' The dialog opens with the requested copy count, but the loop uses whatever count
                ' the user leaves in the dialog; cancelling prints nothing yet still reaches the
                ' archive check and confirmation below.
                prnDialog.PrinterSettings.Copies = Report_Info.Copies
                Application.DoEvents()
                If prnDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Report_Info.ReportObject.PrintOptions.PrinterName = prnDialog.PrinterSettings.PrinterName
                    Debug_to_Log("Printing to printer '" & Report_Info.ReportObject.PrintOptions.PrinterName & "'", Report_Info)
                    ' Each pass prints one collated copy, with start and end page 0 asking for the
                    ' whole report. Each copy has its own Try, so a failed copy shows a message
                    ' and the loop still attempts the next one.
                    For intCopy = 1 To prnDialog.PrinterSettings.Copies
                        Debug_to_Log("Printing copy " & CStr(intCopy) & " of " & CStr(prnDialog.PrinterSettings.Copies), Report_Info)
                        Try
                            Report_Info.ReportObject.PrintToPrinter(1, True, 0, 0)
                            Debug_to_Log("Successfully printed copy " & CStr(intCopy) & " of " & CStr(prnDialog.PrinterSettings.Copies), Report_Info)
                        Catch ex
                            MsgBox("Error printing this report!")
                            Debug_to_Log("Problem printing this report", Report_Info)
                        End Try
                    Next
                End If
            Case "Print No Dialog"
                Debug_to_Log("Printing Report with NO Dialog", Report_Info)
                ' OutputDestination is used as the printer name here. These PrintToPrinter calls
                ' have no Try, so a printing error propagates out of Process_Report.
                Report_Info.ReportObject.PrintOptions.PrinterName = Report_Info.OutputDestination
                For intCopy = 1 To Report_Info.Copies
                    Report_Info.ReportObject.PrintToPrinter(1, True, 0, 0)

                Next
            Case "Export"
                Debug_to_Log("Exporting report", Report_Info)
                ' Set_Export_Params returns True only after a disk export; the archive step then
                ' runs and the method returns, skipping the confirmation message. A False result
                ' (no destination, no report object or an unsupported extension) falls through to
                ' the viewer's own export.
                If Set_Export_Params(Report_Info) Then
                    Check_Export_Write(Report_Info)
                    Exit Sub
                End If
                ' The viewer form is not shown in this branch; it only hosts the viewer so
                ' ExportReport can ask the user for a format and destination.
                With New frmViewReport
                    .Report_Info = Report_Info
                    Application.DoEvents()
                    .rptViewer.ReportSource = Report_Info.ReportObject
                    .Text = Report_Info.ReportObject.SummaryInfo.ReportTitle
                    .rptViewer.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
                    Application.DoEvents()
                    .rptViewer.ExportReport()
                End With
            ' "Initial Load" stops once the report is loaded and set up, with no output, archive
            ' step or confirmation.
            Case "Initial Load"
                Exit Sub
            Case Else
                Debug_to_Log("About to view Report", Report_Info)
                ' Show is non-modal, so this method continues at once with the archive check and
                ' confirmation while the viewer stays open.
                With New frmViewReport
                    .Report_Info = Report_Info
                    Application.DoEvents()
                    .rptViewer.ReportSource = Report_Info.ReportObject
                    .Text = Report_Info.ReportObject.SummaryInfo.ReportTitle
                    .rptViewer.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
                    Application.DoEvents()
                    .Show()
                End With
        End Select

        ' Reached after dialog printing, direct printing, viewer export and viewing;
        ' Check_Export_Write does nothing unless AutoRun is set.
        Check_Export_Write(Report_Info)
        Confirmation_Message(Report_Info)
    End Sub

    ''' <summary>
    ''' Replaces Report_Info.ReportObject with a new ReportDocument, loads into it a fresh copy made
    ''' by Get_Report_Full_Path, and stores the loaded formula in BaseReportSelectSQL for
    ''' Process_Report's reset. Up to three rounds of four increasingly drastic load methods are
    ''' tried. Failures are reported by message box and never thrown, since the outer Catch swallows
    ''' everything.
    ''' </summary>
    Public Sub Load_The_Report(ByRef Report_Info As Report_Stuff)
        Debug_to_Log("About to load the report in Load_The_Report", Report_Info)

        Dim ex As Exception

        Dim strReportName As String = "**Invalid"
        Dim strLoad As String = ""
        Dim strReportLocation As String = ""
        Dim blnLoaded As Boolean
        Dim strMyFolder As String
        Dim lngTryCount As Long


        Try


            Debug_to_Log("About to get report for " & Report_Info.ReportName & " for " & Report_Info.CustomReportLocation & " and then " & Report_Info.ReportLocation, Report_Info)
            Try
                ' ReportObject must already hold an object on entry: reading FileName on Nothing
                ' throws, and the Catch below then ends the load with only a log entry.
                If Report_Info.ReportObject.FileName.ToString > "" Then
                    If System.IO.Path.GetFileName(Report_Info.ReportObject.FileName) <> Report_Info.ReportName Then
                    End If
                End If

            Catch ex
                Debug_to_Log("Unable to load report:" & strLoad, Report_Info)
                Exit Sub
            End Try

            Try


                Debug_to_Log("About to dim report object " & strLoad, Report_Info)
                Dim objReport As New CrystalDecisions.CrystalReports.Engine.ReportDocument
                Try
                    Debug_to_Log("About to set Report_Info.ReportOject to objReport ", Report_Info)
                    ' The new empty document replaces the previous one in Report_Info; the
                    ' previous object is not closed at this point.
                    Report_Info.ReportObject = objReport
                    Application.DoEvents()
                    Debug_to_Log("Set Report_Info.ReportObject ", Report_Info)
                Catch ex
                    Debug_to_Log("I was able to create objreport, but we couldn't set Report_Info.ReportObject ", Report_Info)
                End Try
            Catch ex
                Debug_to_Log("Couldn't create objreport! ", Report_Info)
                Exit Sub
            End Try

            Debug_to_Log("About to get report full path ", Report_Info)
            ' Get_Report_Full_Path returns "" or, on its early exit, Nothing; VB string comparison
            ' treats Nothing as "", so both reach the check below.
            strLoad = Get_Report_Full_Path(Report_Info, Report_Info.ReportName)
            Debug_to_Log("Report Full Path is :" & strLoad, Report_Info)
            Application.DoEvents()

            If strLoad = "" Then
                ' An empty ReportName gets the not-found message; otherwise the file was absent
                ' from both locations or could not be copied.
                If Report_Info.ReportName = "" Then
                    MsgBox("Can't find that report!")
                    Exit Sub
                End If
                MsgBox("We are not able to copy " & Report_Info.ReportName & " to this PC!")
                Exit Sub
            End If

            Debug_to_Log("Loading report: " & strLoad, Report_Info)



            blnLoaded = False
            lngTryCount = 0
            ' Three rounds of every load method, then the user is told.
            Do Until blnLoaded Or lngTryCount = 3
                ' Counts rounds; the Do Until test stops after round three or at the first round
                ' whose load is confirmed below.
                lngTryCount = lngTryCount + 1
                Try
                    Debug_to_Log("About to try to open " & strLoad & " by default method - Attempt # " & lngTryCount, Report_Info)
                    ' First attempt loads by the default method. If it throws, the nested Catches
                    ' try, in order, the temp-copy method, closing and disposing the object before
                    ' loading into a new one, and finally loading into a separate new object
                    ' before assigning it. An exception in that last step is swallowed, so a round
                    ' never throws.
                    Report_Info.ReportObject.Load(strLoad, CrystalDecisions.Shared.OpenReportMethod.OpenReportByDefault)
                    Application.DoEvents()
                    Debug_to_Log("Opened " & strLoad & " by default method", Report_Info)

                Catch ex
                    Try
                        Debug_to_Log("About to try to open " & strLoad & " by temp copy method - Attempt # " & lngTryCount, Report_Info)
                        Report_Info.ReportObject.Load(strLoad, CrystalDecisions.Shared.OpenReportMethod.OpenReportByTempCopy)
                        Debug_to_Log("Opened " & strLoad & " by temp copy method", Report_Info)
                        Application.DoEvents()
                    Catch ex
                        Try
                            Debug_to_Log("About to try to open " & strLoad & " by default method with dispose first - Attempt # " & lngTryCount, Report_Info)
                            ' Close and Dispose release the document that failed to load before a
                            ' new ReportDocument takes its place.
                            Report_Info.ReportObject.Close()
                            Report_Info.ReportObject.Dispose()
                            Application.DoEvents()
                            Report_Info.ReportObject = New CrystalDecisions.CrystalReports.Engine.ReportDocument
                            Application.DoEvents()

                            Report_Info.ReportObject.Load(strLoad, CrystalDecisions.Shared.OpenReportMethod.OpenReportByDefault)
                            Application.DoEvents()

                            Debug_to_Log("Opened " & strLoad & " by default method", Report_Info)
                        Catch ex
                            Try
                                Debug_to_Log("About to try to open " & strLoad & " by creating a new object - Attempt # " & lngTryCount, Report_Info)
                                Dim objReport As New CrystalDecisions.CrystalReports.Engine.ReportDocument
                                ' Loading into a local object first means ReportObject is replaced
                                ' only when this load succeeds; the object is then loaded a second
                                ' time after assignment.
                                objReport.Load(strLoad, CrystalDecisions.Shared.OpenReportMethod.OpenReportByDefault)
                                Application.DoEvents()
                                Report_Info.ReportObject = objReport
                                Report_Info.ReportObject.Load(strLoad, CrystalDecisions.Shared.OpenReportMethod.OpenReportByDefault)
                            Catch ex

                            End Try
                        End Try
                    End Try
                End Try
                Application.DoEvents()

                Try
                    ' Both reads throw when no report is loaded, so they decide blnLoaded
                    ' whichever load branch ran.
                    strReportName = Report_Info.ReportObject.SummaryInfo.ReportTitle
                    ' This formula is what Process_Report restores before each run, so criteria
                    ' added later by Setup_Report never become part of the base.
                    Report_Info.BaseReportSelectSQL = Report_Info.ReportObject.RecordSelectionFormula
                    Debug_to_Log("Base Report Select SQL set to '" & Report_Info.BaseReportSelectSQL, Report_Info)
                    blnLoaded = True
                Catch ex
                    Debug_to_Log("Unable to open " & strLoad & " by any method - Attempt # " & lngTryCount & "!", Report_Info)
                    ' A failed round discards the object and starts the next round with a fresh
                    ' ReportDocument.
                    Report_Info.ReportObject.Dispose()
                    Report_Info.ReportObject = New CrystalDecisions.CrystalReports.Engine.ReportDocument
                    blnLoaded = False
                End Try
            Loop
            ' The user is told only after three failed rounds; the method still returns normally.
            If Not blnLoaded Then MsgBox("We are not able to open " & Report_Info.ReportName & "!")
        Catch ex

        End Try
    End Sub

    ''' <summary>
    ''' Points the loaded report and its subreports at the database from ConnectionStringParsed,
    ''' appends stored per-table criteria to subreport formulas, ANDs SelectSQL and AutoSQL onto the
    ''' main formula, and sets author, title and comments. Any exception shows its message and
    ''' abandons the remaining steps, so whatever was applied before it stays in place.
    ''' </summary>
    Public Sub Setup_Report(ByRef Report_info As Report_Stuff)
        Debug_to_Log("Setting up the report in Setup_Report", Report_info)
        Dim strSQL As String = ""
        Dim strParameters As String
        strParameters = ""
        strParameters = Report_info.Parameters
        Dim strConnection As String = ""
        strConnection = Report_info.ConnectionStringParsed
        Dim strid As String = ""
        Dim strpwd As String
        Dim strserver As String
        Dim strdatabase As String
        Dim strParsePiece As String
        strpwd = ""
        strserver = ""
        strdatabase = ""
        ' Splits the connection string on ";" and each piece on "=", matching keys
        ' case-insensitively; the value is the text between the first and second "=". "Data
        ' Source=srv;Initial Catalog=db;User ID=u;Password=p" gives srv, db, u and p, while
        ' "Password=a=b" gives only "a". Unknown keys are ignored.
        For Each strParsePiece In strConnection.Split(";")
            Select Case strParsePiece.Split("=")(0).ToLower
                Case "data source"
                    strserver = strParsePiece.Split("=")(1)
                Case "initial catalog"
                    strdatabase = strParsePiece.Split("=")(1)
                Case "uid", "user id"
                    strid = strParsePiece.Split("=")(1)
                Case "pwd", "password"
                    strpwd = strParsePiece.Split("=")(1)
                Case Else
            End Select
        Next

        Dim ConnectionInfo As CrystalDecisions.Shared.ConnectionInfo
        Dim LogonInfo As CrystalDecisions.Shared.TableLogOnInfo
        Dim LogonInfos As CrystalDecisions.Shared.TableLogOnInfos
        Dim TableLogonInfo As CrystalDecisions.Shared.TableLogOnInfo
        Dim parameter As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim Table As CrystalDecisions.CrystalReports.Engine.Table
        Dim Tables As CrystalDecisions.CrystalReports.Engine.Tables
        Dim SectionCount As Integer
        Dim ReportSection As CrystalDecisions.CrystalReports.Engine.Section
        Dim ReportObjectCount As Integer
        Dim SubReportObject As CrystalDecisions.CrystalReports.Engine.SubreportObject
        Dim objSubReport As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim objConnInfo As CrystalDecisions.Shared.IConnectionInfo
        Dim objSubDataSet As System.Data.DataSet
        Dim objDataRow As System.Data.DataRow
        Dim ex As Exception
        Dim intRel As Integer
        Dim strValue As String
        Dim dtsWork As System.Data.DataSet
        Dim objRow As System.Data.DataRow

        Dim strSelection As String


        strSelection = ""
        If Report_info.SelectSQL > "" Then
            strSelection = Report_info.SelectSQL
        End If
        If Report_info.AutoSQL > "" Then
            If strSelection > "" Then
                strSelection = strSelection & " AND " & Report_info.AutoSQL
            Else
                strSelection = Report_info.AutoSQL
            End If
        End If


        Try


            LogonInfo = New CrystalDecisions.Shared.TableLogOnInfo
            LogonInfos = New CrystalDecisions.Shared.TableLogOnInfos
            TableLogonInfo = New CrystalDecisions.Shared.TableLogOnInfo
            ConnectionInfo = New CrystalDecisions.Shared.ConnectionInfo
            parameter = New CrystalDecisions.Shared.ParameterDiscreteValue
            objSubReport = New CrystalDecisions.CrystalReports.Engine.ReportDocument
            ' With no user id the connection uses integrated security; otherwise the parsed user
            ' id and password are used.
            With ConnectionInfo
                .ServerName = strserver
                .DatabaseName = strdatabase
                .UserID = strid
                .Password = strpwd
                If strid = "" Then
                    .IntegratedSecurity = True
                Else
                    .IntegratedSecurity = False
                End If
                .AllowCustomConnection = True
            End With

            'get our base table connection
            For Each objConnInfo In Report_info.ReportObject.DataSourceConnections
                If strid = "" Then
                    objConnInfo.SetConnection(strserver, strdatabase, True)
                Else
                    objConnInfo.SetConnection(strserver, strdatabase, strid, strpwd)
                End If
            Next
            Tables = Report_info.ReportObject.Database.Tables
            ' Each table gets the connection info through its LogOnInfo; an error there shows a
            ' message but the loop continues, and TestConnectivity is still called for that table.
            For Each Table In Tables
                TableLogonInfo = Table.LogOnInfo
                Try
                    TableLogonInfo.ConnectionInfo = ConnectionInfo

                    Table.LogOnInfo.ConnectionInfo = ConnectionInfo

                Catch ex
                    MsgBox("Doesn't like setting the connection info")
                End Try
                Table.TestConnectivity()
            Next
            ' The report is refreshed before the parameters are applied, and the final Refresh
            ' later in this method is followed by another Set_Report_Parameters call in
            ' Process_Report.
            Report_info.ReportObject.Refresh()
            Set_Report_Parameters(Report_info)
            ' This logon uses integrated security when either the user id or the password is
            ' empty, while the connection info above looks only at the user id; with a user id and
            ' no password, tables first get a user login and here get integrated security.
            If strid = "" Or strpwd = "" Then
                LogonInfo.ConnectionInfo.IntegratedSecurity = True
            Else
                LogonInfo.ConnectionInfo.IntegratedSecurity = False
                LogonInfo.ConnectionInfo.UserID = strid
                LogonInfo.ConnectionInfo.Password = strpwd

            End If
            LogonInfo.ConnectionInfo.ServerName = strserver
            LogonInfo.ConnectionInfo.DatabaseName = strdatabase
            ' Applies the logon to every main-report table by index, after the per-table
            ' assignments above.
            For intRel = 0 To Report_info.ReportObject.Database.Tables.Count - 1
                Report_info.ReportObject.Database.Tables(intRel).ApplyLogOnInfo(LogonInfo)
            Next

            ' Walks every object of every section, opening each subreport by name and giving all
            ' of its tables the same logon.
            For SectionCount = 0 To Report_info.ReportObject.ReportDefinition.Sections.Count - 1
                For ReportObjectCount = 0 To Report_info.ReportObject.ReportDefinition.Sections(SectionCount).ReportObjects.Count - 1
                    ReportSection = Report_info.ReportObject.ReportDefinition.Sections(SectionCount)
                    If ReportSection.ReportObjects(ReportObjectCount).Kind = CrystalDecisions.Shared.ReportObjectKind.SubreportObject Then
                        SubReportObject = CType(ReportSection.ReportObjects(ReportObjectCount), CrystalDecisions.CrystalReports.Engine.SubreportObject)
                        objSubReport = SubReportObject.OpenSubreport(SubReportObject.SubreportName)

                        'Get Logon Info Tables Set
                        For intRel = 0 To objSubReport.Database.Tables.Count - 1
                            objSubReport.Database.Tables(intRel).ApplyLogOnInfo(LogonInfo)
                            objSubReport.Database.Tables(intRel).ApplyLogOnInfo(LogonInfo)

                            ' Reads the stored non-empty selection fragments for this ReportUseID
                            ' whose table's BaseTable equals the subreport table's name;
                            ' apostrophes in the name are doubled, and CLng makes a non-numeric
                            ' ReportUseID throw into the outer Catch.
                            strSQL = "SELECT tblTableSelect.SelectSQL " _
                                & " FROM [tblTableSelect]" _
                                & " inner join tblReportUseTableSelect on tblTableSelect.TableSelectID=tblReportUseTableSelect.TableSelectID " _
                                & " inner join tblTable on tblReportUseTableSelect.TableID=tblTable.TableID" _
                                & " where tblReportUseTableSelect.ReportUseID=" & CLng(Report_info.ReportUseID) _
                                & " and tblTable.BaseTable='" & Replace(objSubReport.Database.Tables(intRel).Name, "'", "''") & "'" _
                                & " and tblTableSelect.SelectSQL not like ''"
                            objSubDataSet = New DataSet
                            Try
                                Get_Dataset(objSubDataSet, strSQL, Report_info)
                                ' Each fragment is ANDed onto the subreport's own formula: an
                                ' empty formula with fragments A and B becomes "A AND B". Lookup
                                ' errors are swallowed per table so the remaining tables are still
                                ' processed.
                                If objSubDataSet.Tables(0).Rows.Count > 0 Then
                                    For Each objDataRow In objSubDataSet.Tables(0).Rows
                                        If objSubReport.RecordSelectionFormula > "" Then
                                            objSubReport.RecordSelectionFormula = objSubReport.RecordSelectionFormula & " AND "
                                        End If
                                        objSubReport.RecordSelectionFormula = objSubReport.RecordSelectionFormula & objDataRow.Item("SelectSQL")
                                    Next
                                End If
                            Catch ex

                            End Try
                            objSubDataSet.Dispose()
                        Next
                    End If
                Next
            Next

            ' SelectSQL and AutoSQL are ANDed, so "{T.A}=1" and "{T.B}=2" give "{T.A}=1 AND
            ' {T.B}=2"; if SelectSQL is empty, AutoSQL alone is used.
            strSelection = Report_info.SelectSQL
            If Report_info.AutoSQL > "" Then
                If strSelection > "" Then
                    strSelection = strSelection & " AND " & Report_info.AutoSQL
                Else
                    strSelection = Report_info.AutoSQL
                End If
            End If
            ' The combined criteria are appended with AND to the formula, which Process_Report has
            ' reset to the base captured at load; a blank formula is simply replaced.
            If Trim(strSelection) > "" Then
                If Trim(Report_info.ReportObject.RecordSelectionFormula) = "" Then
                    Report_info.ReportObject.RecordSelectionFormula = strSelection
                Else
                    Report_info.ReportObject.RecordSelectionFormula = Report_info.ReportObject.RecordSelectionFormula & " AND " & strSelection
                End If
            End If

            ' The report's own author stays unless the one application name with a company lookup
            ' gets exactly one row, whose CompanyName then becomes the author.
            strValue = Report_info.ReportObject.SummaryInfo.ReportAuthor
            strSQL = ""
            dtsWork = New System.Data.DataSet
            Select Case Report_info.Application
                Case "Daldatec"
                    strSQL = "Select top 1 Name as CompanyName from tblFoodBank"
                Case Else

            End Select
            If strSQL > "" Then
                Get_Dataset(dtsWork, strSQL, Report_info)
                If dtsWork.Tables(0).Rows.Count = 1 Then
                    For Each objRow In dtsWork.Tables(0).Rows
                        strValue = objRow.Item("CompanyName")
                    Next
                End If
            End If
            Report_info.ReportObject.SummaryInfo.ReportAuthor = strValue
            strValue = Report_info.ReportObject.SummaryInfo.ReportTitle
            ' The title becomes the non-blank Description of the tblReport row whose FileName
            ' equals ReportName; with no such row the report's own title is kept.
            strSQL = "Select top 1 Description from tblReport where FileName='" & Replace(Report_info.ReportName, "'", "''") & "' and Description>'' and Description is not null"
            Get_Dataset(dtsWork, strSQL, Report_info)
            If dtsWork.Tables(0).Rows.Count > 0 Then
                For Each objRow In dtsWork.Tables(0).Rows
                    ' Concatenating a space turns a DBNull into text before Trim, so a blank or
                    ' null description cannot replace the title.
                    If Trim(objRow.Item("Description") & " ") > "" Then
                        strValue = objRow.Item("Description")
                    End If
                Next
            End If
            Report_info.ReportObject.SummaryInfo.ReportTitle = strValue
            ' ReportComments carries the readable form of the criteria.
            Report_info.ReportObject.SummaryInfo.ReportComments = Report_info.FriendlySelectSQL
            Report_info.ReportObject.Refresh()


            '''Clean up all clean up stuff
            objSubReport.Close()
            objSubReport.Dispose()
            dtsWork.Clear()
            dtsWork.Dispose()
            GC.Collect()
        Catch ex
            ' Any failure in the setup ends here with the exception text shown; steps after the
            ' failing one are skipped and nothing is rethrown.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies Report_Info.Parameters to the report's parameter fields. Entries are separated by
    ''' Chr(255) and each has the form name=value, so entries "Start=1" and "End=5" set Start to "1"
    ''' and End to "5", always as string values. Entries without "=" are skipped.
    ''' </summary>
    Public Sub Set_Report_Parameters(ByRef Report_Info As Report_Stuff)
        Debug_to_Log("Setting report parameters in Set_Report_Parameters", Report_Info)
        Dim parameter As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim ParamDefs As CrystalDecisions.CrystalReports.Engine.ParameterFieldDefinitions
        Dim ParamDef As CrystalDecisions.CrystalReports.Engine.ParameterFieldDefinition
        Dim ParamValues As CrystalDecisions.Shared.ParameterValues
        Dim strParamArray() As String
        Dim strParamSubArray() As String
        Dim intCount As Integer
        Dim intParamCount As Integer
        Dim strParameters As String

        strParameters = Report_Info.Parameters
        ParamDefs = Report_Info.ReportObject.DataDefinition.ParameterFields
        intParamCount = Report_Info.ReportObject.DataDefinition.ParameterFields.Count
        ' A report whose only parameter field has a "." in its name is treated as having no
        ' parameters, so nothing is set.
        If intParamCount = 1 Then
            If InStr(Report_Info.ReportObject.DataDefinition.ParameterFields(0).ParameterFieldName, ".", CompareMethod.Text) > 0 Then
                intParamCount = 0
            End If
        End If
        ' Nothing is done when the report has no parameter fields or the parameter string is
        ' blank.
        If intParamCount > 0 And Not (Trim(strParameters) = "") Then
            strParamArray = strParameters.Split(Chr(255))
            For intCount = 0 To UBound(strParamArray)
                ' From here to the end of the method a failing statement is skipped and execution
                ' resumes at the next one, so a failure in one entry never stops the remaining
                ' entries.
                On Error Resume Next
                If InStr(strParamArray(intCount), "=") > 0 Then
                    ' Splitting on "=" keeps only the text up to any second "=": "Note=a=b" sets
                    ' Note to "a".
                    strParamSubArray = strParamArray(intCount).Split("=")
                    ' Cleared first, so a name the report does not define sets nothing.
                    ParamDef = Nothing
                    ParamValues = Nothing
                    ParamDef = ParamDefs(strParamSubArray(0))
                    ParamValues = ParamDef.CurrentValues
                    parameter = New CrystalDecisions.Shared.ParameterDiscreteValue
                    parameter.Value = strParamSubArray(1)
                    ' The new value is added to the field's current values before they are applied
                    ' back to the definition.
                    ParamValues.Add(parameter)
                    ParamDef.ApplyCurrentValues(ParamValues)
                End If
            Next
        End If


    End Sub
    ''' <summary>
    ''' Rebuilds the stored criteria for one TableSelectID from its detail rows: removes field rows
    ''' with no detail rows, blanks the stored SQL, then for each table and field turns each
    ''' operator's detail rows into Crystal selection-formula text plus a readable description. Each
    ''' field's fragment is saved on its tblTableSelectField row and the combined text on the
    ''' tblTableSelect row. An ID of 0 does nothing.
    ''' </summary>
    Public Sub Update_TableSelect_SQL(ByVal Report_Info As Report_Stuff, ByVal lngTableSelectID As Long)
        Debug_to_Log("Updating TableSelect SQL in Update_TableSelect_SQL", Report_Info)
        If lngTableSelectID = 0L Then Exit Sub

        Dim objDataSet As System.Data.DataSet
        Dim objTableDataSet As System.Data.DataSet
        Dim objTableFieldDataSet As System.Data.DataSet
        Dim objSelectionDataSet As Data.DataSet
        Dim objGreaterThanDataSet As Data.DataSet
        Dim objNotEqualDataSet As Data.DataSet
        Dim objDeleteRow As Object
        Dim objRow1 As System.Data.DataRow
        Dim objRow2 As System.Data.DataRow
        Dim objRow3 As Object
        Dim objRow4 As Object
        Dim objRow5 As Object
        Dim objRow6 As Object
        Dim objRow7 As Object
        Dim strSQL As String
        Dim strWhereStatement As String = ""
        Dim strFriendlyWhereStatement As String
        Dim strFullFriendlyWhereStatement As String
        Dim strPartWhereStatement As String
        Dim strQuote As String
        Dim strApost As String
        Dim blnLastTableOR As Boolean
        Dim strWherePrefix As String = ""
        Dim strFriendlyValues As String
        Dim strValue As String

        ''Reset SelectSQL and FriendlySelect SQL
        blnLastTableOR = False
        strFullFriendlyWhereStatement = ""
        strPartWhereStatement = ""
        strFriendlyWhereStatement = ""
        objTableDataSet = New System.Data.DataSet
        strValue = ""
        strFriendlyValues = ""
        ' strQuote starts empty and strApost as an apostrophe; field types not named in the type
        ' switch below keep whatever the previous field set.
        strQuote = ""
        strApost = "'"

        ' One row per distinct table used by this selection; each drives a pass over the field
        ' loop below.
        strSQL = "Select distinct tblTable.BaseTable,tblTable.FriendlyName, tblTableSelect.TableID from tblTable inner join tblTableSelect on tblTable.TableID=tblTableSelect.TableID where tblTableSelect.TableSelectID=" & lngTableSelectID
        Get_Dataset(objTableDataSet, strSQL, Report_Info)

        ''Clean up un-used fields
        objDataSet = New System.Data.DataSet
        ' Finds field rows of this selection with no detail lines: the left join counts detail
        ' rows per field and the CASE turns a missing count into 0. Each such row is deleted
        ' below.
        strSQL = "SELECT tbltableSelectField.[TableSelectFieldID] ,tbltableSelectField.[TableSelectID], tbltableSelectField.[FieldID], (case when qryFieldDet.qty >0 then qryFieldDet.qty else 0 end) as Lines " _
            & " FROM [tblTableSelectField]" _
            & " left outer join (Select TableSelectID, FieldID, COUNT(tableSelectfieldDetID) as qty from tblTableSelectFieldDet group by TableSelectID, FieldID) qryFieldDet on tblTableSelectField.TableSelectID = qryFieldDet.TableSelectID AND tblTableSelectField.FieldID=qryFieldDet.FieldID " _
            & " where (case when qryFieldDet.qty >0 then qryFieldDet.qty else 0 end) =0" _
            & " and tblTableSelectField.TableSelectID=" & lngTableSelectID
        Get_Dataset(objDataSet, strSQL, Report_Info)
        If objDataSet.Tables(0).Rows.Count > 0 Then
            For Each objDeleteRow In objDataSet.Tables(0).Rows
                strSQL = "Delete from tblTableSelectField where TableSelectFieldID=" & objDeleteRow("TableSelectFieldID").ToString
                Execute_SQL(strSQL, Report_Info)
            Next
        End If

        ''Reset Select SQL and Friendly Select SQL
        strSQL = "update tbltableSelect set SelectSQL='',FriendlySelectSQL=''  where tblTableSelect.TableSelectID=" & lngTableSelectID
        ' Both stored texts are blanked before the rebuild; the updates at the end of the method
        ' write the new values.
        Execute_SQL(strSQL, Report_Info)


        ''Cycle through tables looking for criteria - a new table gets an "AND" no matter what
        For Each objRow1 In objTableDataSet.Tables(0).Rows
            ''Gather all of the fields and their types
            objTableFieldDataSet = New DataSet
            ' Lists the distinct fields that have detail rows in this selection, with the type
            ' that picks the quoting below.
            strSQL = "Select Distinct tblTableField.TableFieldID, tblTableField.FieldName, tblTableField.FriendlyName, tblTableField.FieldType from tblTableField " _
                & " inner join tblTableSelectFieldDet on tblTableField.TableFieldID=tblTableSelectFieldDet.FieldID" _
                & " where tblTableSelectFieldDet.TableSelectID=" & lngTableSelectID
            Get_Dataset(objTableFieldDataSet, strSQL, Report_Info)
            For Each objRow2 In objTableFieldDataSet.Tables(0).Rows
                ' strApost wraps values in the COMBO, NUMBER and NUMERIC branches of the Equals,
                ' Between, Not Between and Does Not Equal tests, and strQuote wraps values in the
                ' greater and less tests. COMBO uses both, except that DEFAULTWAREHOUSEID values
                ' get no apostrophes; DATE and BOOLEAN set only the apostrophe; NUMBER and NUMERIC
                ' use neither. A COMBO field Status with value A gives {T.Status}='A' for Equals
                ' and {T.Status}>"A" for Greater Than.
                Select Case objRow2("FieldType").ToString.ToUpper
                    Case "COMBO"
                        strQuote = Chr(34)
                        strApost = "'"
                        Select Case objRow2("FieldName").ToString.ToUpper
                            Case "DEFAULTWAREHOUSEID"
                                strApost = ""
                            Case Else
                        End Select
                    Case "DATE", "BOOLEAN"
                        strQuote = ""
                        strApost = "'"
                    Case "NUMBER", "NUMERIC"
                        strQuote = ""
                        strApost = ""
                    Case Else
                End Select
                ' Each field starts with no group open; blnLastTableOR set means a " (" group has
                ' been opened that later range operators join with OR.
                strWherePrefix = ""
                blnLastTableOR = False

                ''Make sure we have the field in the TableSelectFieldDet table
                objDataSet = New DataSet
                ' Makes sure the field has a tblTableSelectField row, which the per-field updates
                ' at the end of this loop write into.
                strSQL = "Select * from tblTableSelectField where TableSelectID=" & lngTableSelectID & " AND FieldID=" & objRow2("TableFieldID")
                Get_Dataset(objDataSet, strSQL, Report_Info)
                If objDataSet.Tables(0).Rows.Count = 0 Then
                    strSQL = "Insert into tblTableSelectField (TableSelectID,FieldID) Values(" & lngTableSelectID & "," & objRow2("TableFieldID") & ")"
                    Execute_SQL(strSQL, Report_Info)
                End If

                'First - all of those "Equals" statements that we are going to have right there out to be ORs
                objSelectionDataSet = New System.Data.DataSet
                strSQL = "Select * from tblTableSelectFieldDet where TableSelectID=" & lngTableSelectID & " AND FieldID=" & objRow2("TableFieldID") & " AND Operator='Equals' Order by FriendlyFieldValue"
                Get_Dataset(objSelectionDataSet, strSQL, Report_Info)
                ' Equals values are ORed inside parentheses and preceded by " (", which opens the
                ' field's group; that group is closed after the Between step. Two NUMBER values 1
                ' and 2 on T.Qty give " (({T.Qty}=1 OR {T.Qty}=2)" here and gain the closing ")"
                ' later.
                If objSelectionDataSet.Tables(0).Rows.Count > 0 Then
                    strWherePrefix = " ("
                    blnLastTableOR = True
                    strPartWhereStatement = ""
                    ' For a BOOLEAN field only the value of the last row, in FriendlyFieldValue
                    ' order, is used, giving "( {T.F}=value)" with the value unquoted.
                    If objRow2("FieldType").ToString.ToUpper = "BOOLEAN" Then strPartWhereStatement = "("
                    ''Change our friendly select statement
                    strFriendlyWhereStatement = objRow1("FriendlyName") & ": " & objRow2("FriendlyName") & " is "
                    strValue = ""
                    strFriendlyValues = ""
                    For Each objRow3 In objSelectionDataSet.Tables(0).Rows
                        If strFriendlyValues > "" Then strFriendlyValues = strFriendlyValues & " or "
                        Select Case objRow2("FieldType").ToString.ToUpper
                            Case "COMBO", "NUMBER", "NUMERIC"
                                If strPartWhereStatement > "" Then strPartWhereStatement = strPartWhereStatement & " OR "
                                strPartWhereStatement = strPartWhereStatement & "{" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}=" & strApost & Replace(objRow3("FieldValue"), "'", "''") & strApost
                            Case "DATE"
                                If strPartWhereStatement > "" Then strPartWhereStatement = strPartWhereStatement & " OR "
                                ' A DATE equality matches the whole day, from DateTime of the
                                ' friendly value up to 23:59:59 that day; the friendly value, not
                                ' FieldValue, goes into the formula.
                                strPartWhereStatement = strPartWhereStatement & "({" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}>=DateTime('" & Replace(objRow3("FriendlyFieldValue"), "'", "''") & "') AND {" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}<=DateTime('" & Replace(objRow3("FriendlyFieldValue"), "'", "''") & " 23:59:59'))"
                            Case "BOOLEAN"
                                strValue = Replace(objRow3("FieldValue"), "'", "''")
                            Case Else
                        End Select
                        strFriendlyValues = strFriendlyValues & objRow3("FriendlyFieldValue")
                    Next
                    Select Case objRow2("FieldType").ToString.ToUpper
                        Case "COMBO", "NUMBER", "NUMERIC"
                            strPartWhereStatement = "(" & strPartWhereStatement & ")"
                        Case "DATE"
                            strPartWhereStatement = "(" & strPartWhereStatement & ")"
                        Case "BOOLEAN"
                            strPartWhereStatement = strPartWhereStatement & " {" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}=" & strValue & ")"
                        Case Else
                    End Select
                    strFriendlyWhereStatement = strFriendlyWhereStatement & strFriendlyValues
                    ' The field's group is ANDed onto the criteria built for earlier fields and
                    ' tables.
                    If strWhereStatement > "" Then strWhereStatement = strWhereStatement & " AND "
                    strWhereStatement = strWhereStatement & strWherePrefix & strPartWhereStatement
                    If strFullFriendlyWhereStatement > "" Then strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & " AND "
                    strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & strFriendlyWhereStatement
                End If


                objGreaterThanDataSet = New DataSet
                strSQL = "Select * from tblTableSelectFieldDet where TableSelectID=" & lngTableSelectID & " AND FieldID=" & objRow2("TableFieldID") & " AND Operator='Greater Than' Order by FriendlyFieldValue"
                Get_Dataset(objGreaterThanDataSet, strSQL, Report_Info)
                If objGreaterThanDataSet.Tables(0).Rows.Count > 0 Then
                    ' If Equals opened no group, this operator opens one and is ANDed to earlier
                    ' criteria; if a group is open, it is ORed inside it. Equals 1 followed by
                    ' Greater Than 5 on a NUMBER field gives " (({T.Qty}=1) OR {T.Qty}>5", and
                    ' after the closing step " (({T.Qty}=1) OR {T.Qty}>5)".
                    If Not blnLastTableOR Then
                        strWherePrefix = " ("
                    End If
                    strPartWhereStatement = "{" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}>"
                    If Not blnLastTableOR Then
                        strPartWhereStatement = strWherePrefix & strPartWhereStatement
                    End If
                    ''Change our friendly select statement
                    strFriendlyWhereStatement = objRow1("FriendlyName") & ": " & objRow2("FriendlyName") & " > "
                    strValue = ""
                    strFriendlyValues = ""
                    For Each objRow4 In objGreaterThanDataSet.Tables(0).Rows
                        ' Every row's value is appended right after the operator, with no
                        ' separator between rows, each wrapped in strQuote and with apostrophes
                        ' doubled.
                        strValue = strValue & strQuote & Replace(objRow4("FieldValue"), "'", "''") & strQuote
                        strFriendlyValues = strFriendlyValues & objRow4("FriendlyFieldValue")
                    Next
                    strPartWhereStatement = strPartWhereStatement & strValue
                    strFriendlyWhereStatement = strFriendlyWhereStatement & strFriendlyValues
                    If strWhereStatement > "" Then
                        If Not blnLastTableOR Then strWhereStatement = strWhereStatement & " AND " Else strWhereStatement = strWhereStatement & " OR "
                    End If
                    strWhereStatement = strWhereStatement & strPartWhereStatement
                    If strFullFriendlyWhereStatement > "" Then
                        If Not blnLastTableOR Then strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & " AND " Else strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & " OR "
                    End If
                    strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & strFriendlyWhereStatement
                    ' After this operator a group is open, so the remaining range operators for
                    ' this field join it with OR.
                    blnLastTableOR = True
                End If
                ''Do the same for Things Greater than or Equals
                objGreaterThanDataSet = New DataSet
                strSQL = "Select * from tblTableSelectFieldDet where TableSelectID=" & lngTableSelectID & " AND FieldID=" & objRow2("TableFieldID") & " AND Operator='Greater Than or Equals' Order by FriendlyFieldValue"
                Get_Dataset(objGreaterThanDataSet, strSQL, Report_Info)
                If objGreaterThanDataSet.Tables(0).Rows.Count > 0 Then
                    If Not blnLastTableOR Then
                        strWherePrefix = " ("
                    End If
                    strPartWhereStatement = "{" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}>="
                    If Not blnLastTableOR Then
                        strPartWhereStatement = strWherePrefix & strPartWhereStatement
                    End If
                    ''Change our friendly select statement
                    strFriendlyWhereStatement = objRow1("FriendlyName") & ": " & objRow2("FriendlyName") & " >= "
                    strValue = ""
                    strFriendlyValues = ""
                    For Each objRow4 In objGreaterThanDataSet.Tables(0).Rows
                        strValue = strValue & strQuote & Replace(objRow4("FieldValue"), "'", "''") & strQuote
                        strFriendlyValues = strFriendlyValues & objRow4("FriendlyFieldValue")
                    Next
                    strPartWhereStatement = strPartWhereStatement & strValue
                    strFriendlyWhereStatement = strFriendlyWhereStatement & strFriendlyValues
                    If strWhereStatement > "" Then
                        If Not blnLastTableOR Then strWhereStatement = strWhereStatement & " AND " Else strWhereStatement = strWhereStatement & " OR "
                    End If
                    strWhereStatement = strWhereStatement & strPartWhereStatement
                    If strFullFriendlyWhereStatement > "" Then
                        If Not blnLastTableOR Then strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & " AND " Else strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & " OR "
                    End If
                    strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & strFriendlyWhereStatement
                    blnLastTableOR = True
                End If
                ''And then all of the ones less than
                objGreaterThanDataSet = New DataSet
                strSQL = "Select * from tblTableSelectFieldDet where TableSelectID=" & lngTableSelectID & " AND FieldID=" & objRow2("TableFieldID") & " AND Operator='Less Than' Order by FriendlyFieldValue"
                Get_Dataset(objGreaterThanDataSet, strSQL, Report_Info)
                If objGreaterThanDataSet.Tables(0).Rows.Count > 0 Then
                    If Not blnLastTableOR Then
                        strWherePrefix = " ("
                    End If
                    strPartWhereStatement = "{" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}<"
                    If Not blnLastTableOR Then
                        strPartWhereStatement = strWherePrefix & strPartWhereStatement
                    End If
                    ''Change our friendly select statement
                    strFriendlyWhereStatement = objRow1("FriendlyName") & ": " & objRow2("FriendlyName") & " < "
                    strValue = ""
                    strFriendlyValues = ""
                    For Each objRow4 In objGreaterThanDataSet.Tables(0).Rows
                        strValue = strValue & strQuote & Replace(objRow4("FieldValue"), "'", "''") & strQuote
                        strFriendlyValues = strFriendlyValues & objRow4("FriendlyFieldValue")
                    Next
                    strPartWhereStatement = strPartWhereStatement & strValue
                    strFriendlyWhereStatement = strFriendlyWhereStatement & strFriendlyValues
                    If strWhereStatement > "" Then
                        If Not blnLastTableOR Then strWhereStatement = strWhereStatement & " AND " Else strWhereStatement = strWhereStatement & " OR "
                    End If
                    strWhereStatement = strWhereStatement & strPartWhereStatement
                    If strFullFriendlyWhereStatement > "" Then
                        If Not blnLastTableOR Then strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & " AND " Else strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & " OR "
                    End If
                    strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & strFriendlyWhereStatement
                    blnLastTableOR = True
                End If
                ''And then all of the ones less than or equals
                objGreaterThanDataSet = New DataSet
                If Not blnLastTableOR Then
                    strWherePrefix = " ("
                End If
                strSQL = "Select * from tblTableSelectFieldDet where TableSelectID=" & lngTableSelectID & " AND FieldID=" & objRow2("TableFieldID") & " AND Operator='Less Than or Equals' Order by FriendlyFieldValue"
                Get_Dataset(objGreaterThanDataSet, strSQL, Report_Info)
                If objGreaterThanDataSet.Tables(0).Rows.Count > 0 Then
                    If Not blnLastTableOR Then
                        strWherePrefix = " ("
                    End If
                    strPartWhereStatement = "{" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}<="
                    If Not blnLastTableOR Then
                        strPartWhereStatement = strWherePrefix & strPartWhereStatement
                    End If
                    ''Change our friendly select statement
                    strFriendlyWhereStatement = objRow1("FriendlyName") & ": " & objRow2("FriendlyName") & " <= "
                    strValue = ""
                    strFriendlyValues = ""
                    For Each objRow5 In objGreaterThanDataSet.Tables(0).Rows
                        strValue = strValue & strQuote & Replace(objRow5("FieldValue"), "'", "''") & strQuote
                        strFriendlyValues = strFriendlyValues & objRow5("FriendlyFieldValue")
                    Next
                    strPartWhereStatement = strPartWhereStatement & strValue
                    strFriendlyWhereStatement = strFriendlyWhereStatement & strFriendlyValues
                    If strWhereStatement > "" Then
                        If Not blnLastTableOR Then strWhereStatement = strWhereStatement & " AND " Else strWhereStatement = strWhereStatement & " OR "
                    End If
                    strWhereStatement = strWhereStatement & strPartWhereStatement
                    If strFullFriendlyWhereStatement > "" Then
                        If Not blnLastTableOR Then strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & " AND " Else strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & " OR "
                    End If
                    strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & strFriendlyWhereStatement
                    blnLastTableOR = True
                End If

                ''And then all of the ones between
                objGreaterThanDataSet = New DataSet
                strSQL = "Select * from tblTableSelectFieldDet where TableSelectID=" & lngTableSelectID & " AND FieldID=" & objRow2("TableFieldID") & " AND Operator='Between' Order by FriendlyFieldValue"
                Get_Dataset(objGreaterThanDataSet, strSQL, Report_Info)
                ' Each Between row becomes an inclusive range and the rows are ORed: NUMBER rows
                ' 1–5 and 10–20 give "(({T.Qty}>=1 AND {T.Qty}<=5) OR ({T.Qty}>=10 AND
                ' {T.Qty}<=20))". DATE ranges use the friendly values and run to 23:59:59 of the
                ' end day.
                If objGreaterThanDataSet.Tables(0).Rows.Count > 0 Then
                    If Not blnLastTableOR Then
                        strWherePrefix = " ("
                    End If
                    strPartWhereStatement = ""
                    strFriendlyWhereStatement = objRow1("FriendlyName") & ": " & objRow2("FriendlyName") & " is between "
                    strValue = ""
                    strFriendlyValues = ""
                    For Each objRow4 In objGreaterThanDataSet.Tables(0).Rows
                        If strValue > "" Then strValue = strValue & ","
                        If strFriendlyValues > "" Then strFriendlyValues = strFriendlyValues & " or "
                        Select Case objRow2("FieldType").ToString.ToUpper
                            Case "COMBO", "NUMBER", "NUMERIC"
                                If strPartWhereStatement > "" Then strPartWhereStatement = strPartWhereStatement & " OR "
                                strPartWhereStatement = strPartWhereStatement & "({" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}>=" & strApost & Replace(objRow4("FieldValue"), "'", "''") & strApost & " AND {" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}<=" & strApost & Replace(objRow4("FieldValue2"), "'", "''") & strApost & ")"
                            Case "DATE"
                                If strPartWhereStatement > "" Then strPartWhereStatement = strPartWhereStatement & " OR "
                                strPartWhereStatement = strPartWhereStatement & "({" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}>=DateTime('" & Replace(objRow4("FriendlyFieldValue"), "'", "''") & "') AND {" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}<=DateTime('" & Replace(objRow4("FriendlyFieldValue2"), "'", "''") & " 23:59:59'))"
                            Case Else
                        End Select
                        strFriendlyValues = strFriendlyValues & objRow4("FriendlyFieldValue") & " to " & objRow4("FriendlyFieldValue2")
                    Next
                    Select Case objRow2("FieldType").ToString.ToUpper
                        Case "COMBO", "NUMBER", "NUMERIC"
                            strPartWhereStatement = "(" & strPartWhereStatement & ")"
                        Case "DATE"
                            strPartWhereStatement = "(" & strPartWhereStatement & ")"
                        Case Else
                    End Select

                    ' The opening " (" is added only when no group was open; otherwise the range
                    ' joins the open group with OR.
                    If Not blnLastTableOR Then
                        strPartWhereStatement = strWherePrefix & strPartWhereStatement
                    End If
                    strFriendlyWhereStatement = strFriendlyWhereStatement & strFriendlyValues
                    If strWhereStatement > "" Then
                        If Not blnLastTableOR Then strWhereStatement = strWhereStatement & " AND " Else strWhereStatement = strWhereStatement & " OR "
                    End If
                    strWhereStatement = strWhereStatement & strPartWhereStatement
                    If strFullFriendlyWhereStatement > "" Then
                        If Not blnLastTableOR Then strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & " AND " Else strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & " OR "
                    End If
                    strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & strFriendlyWhereStatement
                    blnLastTableOR = True
                End If
                ' Closes the field's group if any of the Equals, greater, less or Between steps
                ' opened it; Not Between and Does Not Equal come after the close and are joined
                ' with AND.
                If blnLastTableOR Then
                    strWhereStatement = strWhereStatement & ")"
                End If

                ''And then all of the ones NOT between
                objGreaterThanDataSet = New DataSet
                strSQL = "Select * from tblTableSelectFieldDet where TableSelectID=" & lngTableSelectID & " AND FieldID=" & objRow2("TableFieldID") & " AND Operator='Not Between' Order by FriendlyFieldValue"
                Get_Dataset(objGreaterThanDataSet, strSQL, Report_Info)
                ' Each Not Between row excludes its range and the rows are ANDed: rows 1–5 and
                ' 10–20 give "(({T.Qty}<1 OR {T.Qty}>5) AND ({T.Qty}<10 OR {T.Qty}>20))".
                If objGreaterThanDataSet.Tables(0).Rows.Count > 0 Then
                    strPartWhereStatement = ""
                    strFriendlyWhereStatement = objRow1("FriendlyName") & ": " & objRow2("FriendlyName") & " is Not Between "
                    strValue = ""
                    strFriendlyValues = ""
                    For Each objRow7 In objGreaterThanDataSet.Tables(0).Rows
                        If strValue > "" Then strValue = strValue & ","
                        If strFriendlyValues > "" Then strFriendlyValues = strFriendlyValues & " or "
                        Select Case objRow2("FieldType").ToString.ToUpper
                            Case "COMBO", "NUMBER", "NUMERIC"
                                If strPartWhereStatement > "" Then strPartWhereStatement = strPartWhereStatement & " AND "
                                strPartWhereStatement = strPartWhereStatement & "({" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}<" & strApost & Replace(objRow7("FieldValue"), "'", "''") & strApost & " OR {" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}>" & strApost & Replace(objRow7("FieldValue2"), "'", "''") & strApost & ")"
                            Case "DATE"
                                If strPartWhereStatement > "" Then strPartWhereStatement = strPartWhereStatement & " AND "
                                strPartWhereStatement = strPartWhereStatement & "({" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}<DateTime('" & Replace(objRow7("FriendlyFieldValue"), "'", "''") & "') OR {" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}>DateTime('" & Replace(objRow7("FriendlyFieldValue2"), "'", "''") & " 23:59:59'))"
                            Case Else
                        End Select
                        strFriendlyValues = strFriendlyValues & objRow7("FriendlyFieldValue") & " to " & objRow7("FriendlyFieldValue2")
                    Next
                    Select Case objRow2("FieldType").ToString.ToUpper
                        Case "COMBO", "NUMBER", "NUMERIC"
                            strPartWhereStatement = "(" & strPartWhereStatement & ")"
                        Case "DATE"
                            strPartWhereStatement = "(" & strPartWhereStatement & ")"
                        Case Else
                    End Select

                    strFriendlyWhereStatement = strFriendlyWhereStatement & strFriendlyValues
                    If strWhereStatement > "" Then strWhereStatement = strWhereStatement & " AND "
                    strWhereStatement = strWhereStatement & strPartWhereStatement
                    If strFullFriendlyWhereStatement > "" Then strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & " AND "
                    strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & strFriendlyWhereStatement
                End If


                ''And then all of the ones that don't equal
                objNotEqualDataSet = New DataSet
                strSQL = "Select * from tblTableSelectFieldDet where TableSelectID=" & lngTableSelectID & " AND FieldID=" & objRow2("TableFieldID") & " AND Operator='Does Not Equal' Order by FriendlyFieldValue"
                Get_Dataset(objNotEqualDataSet, strSQL, Report_Info)
                ' Each excluded value becomes a <> test and the tests are ANDed; a DATE value
                ' excludes its whole day, from its start to 23:59:59.
                If objNotEqualDataSet.Tables(0).Rows.Count > 0 Then
                    strPartWhereStatement = ""
                    ''Change our friendly select statement
                    strFriendlyWhereStatement = objRow1("FriendlyName") & ": " & objRow2("FriendlyName") & " is NOT "
                    strValue = ""
                    strFriendlyValues = ""
                    For Each objRow6 In objNotEqualDataSet.Tables(0).Rows
                        If strValue > "" Then strValue = strValue & Chr(254)
                        If strFriendlyValues > "" Then strFriendlyValues = strFriendlyValues & " or "
                        Select Case objRow2("FieldType").ToString.ToUpper
                            Case "COMBO", "NUMBER", "NUMERIC"
                                If strPartWhereStatement > "" Then strPartWhereStatement = strPartWhereStatement & " AND "
                                strPartWhereStatement = strPartWhereStatement & "{" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}<>" & strApost & Replace(objRow6("FieldValue"), "'", "''") & strApost
                            Case "DATE"
                                If strPartWhereStatement > "" Then strPartWhereStatement = strPartWhereStatement & " AND "
                                strPartWhereStatement = strPartWhereStatement & "({" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}<DateTime('" & Replace(objRow6("FriendlyFieldValue"), "'", "''") & "') OR {" & objRow1("BaseTable") & "." & objRow2("FieldName") & "}>DateTime('" & Replace(objRow6("FriendlyFieldValue"), "'", "''") & " 23:59:59'))"
                            Case Else
                        End Select
                        strFriendlyValues = strFriendlyValues & objRow6("FriendlyFieldValue")
                    Next
                    Select Case objRow2("FieldType").ToString.ToUpper
                        Case "COMBO", "NUMBER", "NUMERIC"
                            strPartWhereStatement = "(" & strPartWhereStatement & ")"
                        Case "DATE"
                            strPartWhereStatement = "(" & strPartWhereStatement & ")"
                        Case Else
                    End Select

                    strFriendlyWhereStatement = strFriendlyWhereStatement & strFriendlyValues
                    If strWhereStatement > "" Then strWhereStatement = strWhereStatement & " AND "
                    strWhereStatement = strWhereStatement & strPartWhereStatement
                    If strFullFriendlyWhereStatement > "" Then strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & " AND "
                    strFullFriendlyWhereStatement = strFullFriendlyWhereStatement & strFriendlyWhereStatement
                End If


                ''Update the field in the TableSelectDet to have the right SQL for the field
                ''This is aside from the full select SQL code
                strSQL = "Update tblTableSelectField set SelectSQL='" & Replace(strPartWhereStatement, "'", "''") & "' where TableSelectID=" & lngTableSelectID & " AND FieldID=" & objRow2("TableFieldID")
                ' The per-field SQL and friendly text are whichever operator step ran last for
                ' this field, not the field's whole group; with Equals and Does Not Equal rows,
                ' only the Does Not Equal fragment is stored here.
                Execute_SQL(strSQL, Report_Info)
                strSQL = "Update tblTableSelectField set FriendlySelectSQL='" & Replace(strFriendlyWhereStatement, "'", "''") & "' where TableSelectID=" & lngTableSelectID & " AND FieldID=" & objRow2("TableFieldID")
                Execute_SQL(strSQL, Report_Info)

                ' Cleared so the next field starts without this field's fragment.
                strPartWhereStatement = ""
                strFriendlyValues = ""
            Next
        Next


        'Update the table in the TableSelect with the SQL
        strSQL = "Update tblTableSelect set SelectSQL='" & Replace(strWhereStatement, "'", "''") & "' where TableSelectID=" & lngTableSelectID
        ' The combined criteria, apostrophes doubled, become this selection's SelectSQL, which
        ' Setup_Report reads for subreport tables linked through tblReportUseTableSelect.
        Execute_SQL(strSQL, Report_Info)
        'Update the table in the TableSelect with the Friendly SQL
        strSQL = "Update tblTableSelect set FriendlySelectSQL='" & Replace(strFullFriendlyWhereStatement, "'", "''") & "' where TableSelectID=" & lngTableSelectID
        ' The readable text, with the same AND and OR joins, is stored alongside.
        Execute_SQL(strSQL, Report_Info)

    End Sub

    ''' <summary>
    ''' Parses ConnectionStringParsed the same way as Setup_Report, here also accepting "userid",
    ''' and returns a ConnectionInfo of type CRQE carrying server, database, user id and password;
    ''' integrated security is not set.
    ''' </summary>
    Public Function Connection_Info(ByVal Report_Info As Report_Stuff) As CrystalDecisions.Shared.ConnectionInfo

        Dim strConnection As String = ""
        Dim ConnectionInfo As CrystalDecisions.Shared.ConnectionInfo
        Dim strserver As String
        Dim strdatabase As String
        Dim strid As String
        Dim strpwd As String
        ConnectionInfo = New CrystalDecisions.Shared.ConnectionInfo
        strConnection = Report_Info.ConnectionStringParsed

        Dim strParsePiece As String
        strid = ""
        strpwd = ""
        strserver = ""
        strdatabase = ""
        For Each strParsePiece In strConnection.Split(";")
            Select Case strParsePiece.Split("=")(0).ToLower
                Case "data source"
                    strserver = strParsePiece.Split("=")(1)
                Case "initial catalog"
                    strdatabase = strParsePiece.Split("=")(1)
                Case "uid", "userid", "user id"
                    strid = strParsePiece.Split("=")(1)
                Case "pwd", "password"
                    strpwd = strParsePiece.Split("=")(1)
                Case Else
            End Select
        Next
        ConnectionInfo.DatabaseName = strdatabase
        ConnectionInfo.ServerName = strserver
        ConnectionInfo.UserID = strid
        ConnectionInfo.Password = strpwd
        ConnectionInfo.Type = CrystalDecisions.Shared.ConnectionInfoType.CRQE
        Return ConnectionInfo
    End Function
    ''' <summary>
    ''' Returns the value of the named entry in Report_Info.Parameters, matching names
    ''' case-insensitively; the last match wins and "" comes back when none matches. With entries
    ''' "Start=1" and "End=5", asking for "end" returns "5". A matching entry without "=" throws,
    ''' since there is no second piece.
    ''' </summary>
    Public Function Parse_Parameter(ByVal Report_Info As Report_Stuff, ByVal strParameterName As String) As String
        ''This should help figure out exactly what the code is for a parameter
        Dim strParam As String = ""
        Dim strParameters As String
        Dim strParamPiece As String
        strParameters = Report_Info.Parameters
        For Each strParamPiece In strParameters.Split(Chr(255))
            If strParamPiece.Split("=")(0).ToLower = strParameterName.ToLower Then
                strParam = strParamPiece.Split("=")(1)
            End If
        Next
        Return strParam
    End Function
    ''' <summary>
    ''' Exports the report to a disk file whose format follows the target's extension, returning
    ''' True only after ExportToDisk finishes. Process_Report treats False as a cue to let the
    ''' viewer export instead.
    ''' </summary>
    Public Function Set_Export_Params(ByRef Report_Info As Report_Stuff) As Boolean
        Set_Export_Params = False
        ' And binds tighter than Or, so the test reads: (no options and no destination) or no
        ' report object.
        If Report_Info.OutputOptions = "" And Report_Info.OutputDestination = "" Or Report_Info.ReportObject Is Nothing Then
            Exit Function
        End If
        Dim objDiskFileDestination As New CrystalDecisions.Shared.DiskFileDestinationOptions
        Dim objExchFolderDestination As New CrystalDecisions.Shared.ExchangeFolderDestinationOptions
        Dim objExportOptions As CrystalDecisions.Shared.ExportOptions
        Dim strOption As String
        Dim FoundFileName As System.IO.FileInfo

        Dim objMicrosoftMailDestination As New CrystalDecisions.Shared.MicrosoftMailDestinationOptions
        objExportOptions = Report_Info.ReportObject.ExportOptions


        Dim strFilePath As String = ""
        ' OutputDestination wins; otherwise each Chr(255)-separated option containing
        ' "diskfilename" in any case supplies the text after its first Chr(254) as the path, a
        ' later match overriding an earlier one. InStr's position counts as True when non-zero.
        If Report_Info.OutputDestination > "" Then
            strFilePath = Report_Info.OutputDestination
        Else
            For Each strOption In Report_Info.OutputOptions.Split(Chr(255))
                If InStr(LCase(strOption), "diskfilename", CompareMethod.Text) Then
                    strFilePath = strOption.Split(Chr(254))(1)
                End If
            Next
        End If

        objDiskFileDestination.DiskFileName = strFilePath
        ' With no path found, strFilePath stays empty and GetFileInfo throws, which is not caught
        ' here.
        FoundFileName = My.Computer.FileSystem.GetFileInfo(strFilePath)

        Dim PdfFormat As New CrystalDecisions.Shared.PdfRtfWordFormatOptions()
        Dim ExcelFormat As New CrystalDecisions.Shared.ExcelFormatOptions()

        ' The extension picks the format, case-insensitively through UCase: "out.pdf" exports as
        ' PortableDocFormat and "out.txt" as tab-separated text. Any other extension, or none,
        ' returns False before anything is exported.
        Select Case UCase(FoundFileName.Extension)
            Case ".PDF"
                objExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
            Case ".CSV"
                objExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.CharacterSeparatedValues
            Case ".DOC", ".DOCX"
                objExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows
            Case ".TXT"
                objExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.TabSeperatedText
            Case ".XML"
                objExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.Xml
            Case ".RTF"
                objExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.RichText
            Case ".XLS", ".XLSX"
                objExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.Excel
            Case Else
                ''Neither is there
                Exit Function
        End Select

        objExportOptions.ExportDestinationOptions = objDiskFileDestination
        ' PdfRtfWordFormatOptions are the default; Left(..., 4) = ".XLS" matches both .XLS and
        ' .XLSX and swaps in ExcelFormatOptions.
        objExportOptions.FormatOptions = PdfFormat
        If Left(UCase(FoundFileName.Extension), 4) = ".XLS" Then
            objExportOptions.FormatOptions = ExcelFormat
        End If
        objExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile

        Report_Info.ReportObject.ExportToDisk(objExportOptions.ExportFormatType, strFilePath)
        Set_Export_Params = True
    End Function
    ''' <summary>
    ''' Adds a tblReportDet row for each main-report parameter that lacks exactly one PARAM row with
    ''' its field name. New rows are numbered after the highest existing PARAMn, typed from the
    ''' parameter's value kind, labelled with its prompt text and, for string parameters, given a
    ''' default value.
    ''' </summary>
    Public Sub Test_Custom_Params(ByVal Report_Info As Report_Stuff)
        ''This looks to see if there are any custom parameters with this report that don't appear in tblReportDet
        ''Get ReportID

        Debug_to_Log("Testing for Custom Parameters in Test_Custom_Params", Report_Info)
        If Trim(Report_Info.ReportName) = "" Then
            Exit Sub
        End If

        Dim lngReportID As Long = 0
        Dim strSQL As String
        Dim objReports As System.Data.DataSet
        Dim objTableSet As System.Data.DataSet
        Dim ParamDefinition As Object
        Dim objParamValue As Object
        Dim strValueKind As String
        Dim strFieldName As String
        Dim strDisplayName As String
        Dim strDataType As String
        Dim objRow As Object
        Dim intMax As Long
        Dim strValue As String

        strSQL = "Select top 1 tblReport.ReportID from tblReport where tblReport.FileName='" & Replace(Report_Info.ReportName, "'", "''") & "'"

        objReports = New System.Data.DataSet
        Get_Dataset(objReports, strSQL, Report_Info)

        ' Because of "top 1" the query returns at most one row, so this Else runs only when no
        ' tblReport row has that file name.
        If objReports.Tables(0).Rows.Count = 1 Then
            For Each objRow In objReports.Tables(0).Rows
                lngReportID = objRow("ReportID")
            Next
        Else
            MsgBox("Oops! Duplicate or missing Report File Name! - " & Report_Info.ReportName)
            Exit Sub
        End If
        ' ParamDefinition is declared Object, so its members are bound late, by name, at run time.
        For Each ParamDefinition In Report_Info.ReportObject.DataDefinition.ParameterFields
            ' Parameters whose ReportName is set belong to a subreport and are skipped.
            If ParamDefinition.reportname > "" Then
                Continue For
            End If
            ' FormulaName has braces, e.g. "{?Start}", which become "?Start" for matching against
            ' FieldName.
            strFieldName = ParamDefinition.FormulaName
            strFieldName = Replace(strFieldName, "{", "")
            strFieldName = Replace(strFieldName, "}", "")
            objTableSet = New System.Data.DataSet
            strSQL = "Select * from tblReportDet where ReportID=" & lngReportID & " AND SortSelect like 'PARAM%' and FieldName='" & Replace(strFieldName, "'", "''") & "'"
            Get_Dataset(objTableSet, strSQL, Report_Info)
            ' Both a missing row and duplicate rows lead to a new insert.
            If objTableSet.Tables(0).Rows.Count <> 1 Then

                ''Get Max Query number
                intMax = 0L
                strDisplayName = ""
                strDataType = "TEXT"
                strValue = ""
                strValueKind = ""
                ' Takes the highest number after the five-letter "PARAM" prefix for this report:
                ' with PARAM3 and PARAM12 present MaxParam is 12 and the new row is PARAM13; with
                ' none, intMax stays 0 and the row is PARAM1. A non-numeric tail after PARAM makes
                ' the cast fail in the query.
                strSQL = "select ReportID, max(cast(right(sortselect,len(sortselect)-5) as int)) as MaxParam " _
                    & " from tblReportDet where ReportID=" & lngReportID & " and SortSelect like 'PARAM%' Group by ReportID"
                objReports = New System.Data.DataSet
                Get_Dataset(objReports, strSQL, Report_Info)
                If objReports.Tables(0).Rows.Count = 1 Then
                    For Each objRow In objReports.Tables(0).Rows
                        intMax = objRow("MaxParam")
                    Next
                End If
                objReports.Clear()
                objReports.Dispose()
                GC.Collect()
                intMax = intMax + 1
                ' Boolean and date parameters become BOOLEAN and DATE; string parameters stay TEXT
                ' and take the last of their default values; any other kind is stored as TEXT with
                ' no default.
                strValueKind = ParamDefinition.parametervaluekind.ToString
                Select Case strValueKind
                    Case "BooleanParameter"
                        strDataType = "BOOLEAN"
                    Case "DateParameter"
                        strDataType = "DATE"
                    Case "StringParameter"
                        strDataType = "TEXT"
                        For Each objParamValue In ParamDefinition.defaultvalues
                            strValue = objParamValue.Value.ToString
                        Next
                    Case Else
                End Select
                ' The default goes into the insert as a quoted literal with apostrophes doubled,
                ' or as NULL when empty.
                If strValue > "" Then
                    strValue = "'" & Replace(strValue, "'", "''") & "'"
                Else
                    strValue = "NULL"
                End If
                strDisplayName = strFieldName
                ' The prompt text, apostrophes doubled, replaces the field name as display name;
                ' if reading it throws, the field name is kept.
                Try
                    strDisplayName = Replace(ParamDefinition.PromptText.ToString, "'", "''")
                Catch

                End Try

                strSQL = "Insert into tblReportDet(ReportID,SortSelect,DataType,DisplayName,FieldName,ComboValue) values(" & lngReportID & ",'PARAM" & intMax & "','" & strDataType & "','" & strDisplayName & "','" & Replace(strFieldName, "'", "''") & "'," & strValue & ")"
                Execute_SQL(strSQL, Report_Info)
                intMax = intMax + 1

            End If
            objTableSet.Clear()
            objTableSet.Dispose()
            GC.Collect()

        Next
        ''Clean up temp objects
        objReports.Clear()
        objReports.Dispose()
        GC.Collect()
    End Sub

    Public Sub Write_File_To_DB(ByVal WebDocument As WebDocument_Stuff)
        Dim strSQL As String = ""
        Dim objFinfo As System.IO.FileInfo
        Dim FileSize As Long
        Dim objFile As System.IO.FileStream
        Dim byFileData As Byte()
        Dim objUTF8 As System.Text.UTF8Encoding
        Dim oParam As SqlClient.SqlParameter
        Dim objCommand As SqlClient.SqlCommand

        objFinfo = New System.IO.FileInfo(WebDocument.FileName)
        FileSize = objFinfo.Length
        If FileSize < 2048 Then
            Exit Sub
        End If
        objFile = New System.IO.FileStream(WebDocument.FileName, IO.FileMode.Open, System.IO.FileAccess.Read)
        ' The buffer is sized to the whole file, with CInt capping the length at Integer range.
        ' Opening and reading happen before the Try, so a missing or unreadable file throws to the
        ' caller.
        ReDim byFileData(CInt(objFile.Length) - 1)
        objUTF8 = New System.Text.UTF8Encoding
        objFile.Read(byFileData, 0, objFile.Length)
        objFile.Close()
        Try


            ' FileExtension is stored without its dot ("scan.pdf" gives "pdf"), FileName without
            ' its folder, and FileType from Get_FileType rather than from WebDocument.FileType.
            strSQL = "Insert into tblWebDocument(WebDocumentType,EntityRef,EntityID,FileName,FileExtension,EntityType,FileType,UserName,UploadDate,Comment,BinaryData) values('" _
                & Replace(WebDocument.WebDocumentType, "'", "''") & "','" _
                & Replace(WebDocument.EntityRef, "'", "''") & "'," _
                & WebDocument.EntityID & ",'" _
                & Replace(System.IO.Path.GetFileName(WebDocument.FileName), "'", "''") & "','" _
                & Replace(System.IO.Path.GetExtension(WebDocument.FileName), ".", "") & "','" _
                & Replace(WebDocument.EntityType, "'", "''") & "','" _
                & Replace(Get_FileType(WebDocument.FileName), "'", "''") & "','" _
                & Replace(WebDocument.Report_Info.UserID, "'", "''") & "'," _
                & SQLDate(Now, True) & ",'" _
                & Replace(WebDocument.Comment, "'", "''") & "',@BLOBValue)"

            objCommand = New System.Data.SqlClient.SqlCommand(strSQL, WebDocument.Report_Info.SQLConn)

            ' The blob is typed Binary with the array's length as its size, so the whole file is
            ' sent as one value.
            oParam = New SqlClient.SqlParameter("@BLOBValue",
                  Data.SqlDbType.Binary,
                  byFileData.Length,
                  ParameterDirection.Input.ToString)
            oParam.Value = byFileData
            objCommand.Parameters.Add(oParam)
            objCommand.ExecuteNonQuery()
        Catch
            MsgBox("There was an error writing " & WebDocument.FileName & " to the database with " & strSQL)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Shows the confirmation form without blocking, and only when ConfirmationMessage is
    ''' non-empty.
    ''' </summary>
    Public Sub Confirmation_Message(ByVal Report_Info As Report_Stuff)
        If Report_Info.ConfirmationMessage = "" Then
            Exit Sub
        End If
        With New frmConfirm
            .Report_Info = Report_Info
            .Show()
        End With
    End Sub

    ''' <summary>
    ''' Deletes every file in mydir matching the pattern, clearing attributes first so read-only
    ''' files can go. Each file's errors are swallowed, so locked files simply remain; an error
    ''' listing the folder is not caught here.
    ''' </summary>
    Public Sub Kill_Temp_Rpt(ByVal mydir As String, Optional ByVal strWildCard As String = "*.rpt")
        Dim ex As Exception
        Dim strHoldFile As String
        For Each strHoldFile In System.IO.Directory.GetFiles(mydir, strWildCard)
            Try
                System.IO.File.SetAttributes(strHoldFile, IO.FileAttributes.Normal)
            Catch

            End Try
            Try
                System.IO.File.Delete(strHoldFile)
            Catch ex

            End Try
        Next
    End Sub

    ''' <summary>
    ''' With AutoRun set, exports one PDF per row selected by SelectSQL for six known report names
    ''' and stores each through Write_File_To_DB. Order reports look up tblOrder rows and file under
    ''' the agency; receipt, PO and pre-receipt reports look up tblLog rows and file under the
    ''' donor. Other report names export nothing, and the formula is restored at the end.
    ''' </summary>
    Public Sub Check_Export_Write(ByVal Report_Info As Report_Stuff)
        If Report_Info.AutoRun Then
            Dim strWebDocumentType As String
            Dim objWebDoc As New WebDocument_Stuff
            Dim objObjectSet As System.Data.DataSet
            Dim strSQL As String
            Dim objRow As DataRow
            Dim strFile As String
            Dim objRowSet As System.Data.DataSet
            Dim objRow2 As DataRow
            Dim strFileName As String
            ' Each archived PDF holds its own order or log: the formula is narrowed per row, then put back.
            Dim strFormula As String = Report_Info.ReportObject.RecordSelectionFormula
            strWebDocumentType = ""
            ' LCase makes the report-name match case-insensitive.
            Select Case LCase(Report_Info.ReportName)
                Case "rptagencyinvoice.rpt", "rptcreditmemo.rpt", "rptorderhardcopy.rpt"
                    ''Create and archive the file

                    objObjectSet = New DataSet
                    ' Stripping braces turns a Crystal field reference such as
                    ' "{tblOrder.OrderID}=5" into plain SQL "tblOrder.OrderID=5", so SelectSQL
                    ' picks the same rows in the database query.
                    strSQL = "Select tblOrder.* from tblOrder WHERE " & Replace(Replace(Report_Info.SelectSQL, "{", ""), "}", "")
                    Get_Dataset(objObjectSet, strSQL, Report_Info)
                    For Each objRow In objObjectSet.Tables(0).Rows
                        ' Each PDF is named from the row's OrderRef in the same per-user folder
                        ' that holds report copies.
                        strFile = Environ("APPDATA") & "\" & My.Application.Info.CompanyName & "\" & My.Application.Info.AssemblyName & "\" & Report_Info.UserID & "\" & objRow("OrderRef") & ".PDF"
                        Debug_to_Log("About to export PDF for Order to " & strFile, Report_Info)
                        ' The base formula is parenthesised so an OR inside it cannot bind to the
                        ' added test: "A OR B" becomes "(A OR B) AND {tblOrder.OrderID} = 7",
                        ' limiting the export to order 7.
                        Report_Info.ReportObject.RecordSelectionFormula = "(" & strFormula & ") AND {tblOrder.OrderID} = " & objRow("OrderID")
                        Report_Info.ReportObject.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, strFile)
                        Select Case LCase(Report_Info.ReportName)
                            Case "rptagencyinvoice.rpt"
                                strWebDocumentType = "Invoice"
                            Case "rptcreditmemo.rpt"
                                strWebDocumentType = "Credit Memo"
                            Case "rptorderhardcopy.rpt"
                                strWebDocumentType = "Order Hard Copy"
                        End Select
                        Debug_to_Log("About to write PDF to database for Order to " & strFile, Report_Info)
                        ''Write it to the DataBase
                        objWebDoc.WebDocumentType = strWebDocumentType
                        objWebDoc.EntityRef = objRow("OrderRef")
                        ' Order documents are filed under the order's AgencyID with entity type
                        ' "Agency".
                        objWebDoc.EntityID = objRow("AgencyID")
                        objWebDoc.EntityType = "Agency"
                        objWebDoc.FileName = strFile
                        objWebDoc.FileType = "Adobe Acrobat"
                        objWebDoc.Report_Info = Report_Info
                        objWebDoc.Comment = ""
                        objWebDoc.WebDocumentID = 0
                        ' Write_File_To_DB skips files shorter than 2048 bytes, so a very small
                        ' PDF stays on disk but is not stored.
                        Write_File_To_DB(objWebDoc)
                        Debug_to_Log("Done with export PDF for Order to " & strFile, Report_Info)

                    Next
                Case "rptdonorreceipt.rpt", "rptpoform.rpt", "rptprereceipt.rpt"
                    ''Create and archive the file

                    objRowSet = New DataSet
                    Select Case LCase(Report_Info.ReportName)
                        Case "rptdonorreceipt.rpt"
                            strWebDocumentType = "Receipt"
                        Case "rptpoform.rpt"
                            strWebDocumentType = "PO"
                        Case "rptprereceipt.rpt"
                            strWebDocumentType = "PreReceipt"
                    End Select
                    strSQL = "Select tblLog.* from tblLog WHERE " & Replace(Replace(Report_Info.SelectSQL, "{", ""), "}", "")
                    Get_Dataset(objRowSet, strSQL, Report_Info)
                    ' Same per-row export as for orders, narrowed by LogID, named from LogRef and
                    ' filed under the row's DonorID.
                    For Each objRow2 In objRowSet.Tables(0).Rows
                        strFileName = Environ("APPDATA") & "\" & My.Application.Info.CompanyName & "\" & My.Application.Info.AssemblyName & "\" & Report_Info.UserID & "\" & objRow2("LogRef") & ".PDF"
                        Report_Info.ReportObject.RecordSelectionFormula = "(" & strFormula & ") AND {tblLog.LogID} = " & objRow2("LogID")
                        Report_Info.ReportObject.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, strFileName)
                        objWebDoc.WebDocumentType = strWebDocumentType
                        objWebDoc.EntityRef = objRow2("LogRef")
                        objWebDoc.EntityID = objRow2("DonorID")
                        objWebDoc.EntityType = "Donor"
                        objWebDoc.FileName = strFileName
                        objWebDoc.FileType = "Adobe Acrobat"
                        objWebDoc.Report_Info = Report_Info
                        objWebDoc.Comment = ""
                        objWebDoc.WebDocumentID = 0
                        Write_File_To_DB(objWebDoc)
                    Next
            End Select
            ' Restores the formula read at the start so later output from the same report object
            ' is not limited to the last exported row.
            Report_Info.ReportObject.RecordSelectionFormula = strFormula
        End If

    End Sub
    ''' <summary>
    ''' Opens the file with the program the shell associates with it, in a normal window; a missing
    ''' file or association makes Start throw to the caller.
    ''' </summary>
    Public Sub Open_File(ByVal strFileName As String)
        Dim Opener As New System.Diagnostics.Process()
        Dim starter As New System.Diagnostics.ProcessStartInfo(strFileName)
        starter.UseShellExecute = True
        starter.WindowStyle = ProcessWindowStyle.Normal
        Opener.StartInfo = starter
        Opener.Start()
    End Sub
    ''' <summary>
    ''' Maps the extension, case-insensitively, to one of four labels for PDF, word-processor,
    ''' spreadsheet and image files; any other extension, or none, gives "". Write_File_To_DB stores
    ''' this value as the FileType column.
    ''' </summary>
    Public Function Get_FileType(ByVal strFileName As String) As String
        Get_FileType = ""
        Dim strExtension As String = ""
        strExtension = System.IO.Path.GetExtension(strFileName)
        Select Case LCase(strExtension)
            Case ".pdf"
                Get_FileType = "Adobe Acrobat"
            Case ".doc", ".docx"
                Get_FileType = "Microsoft Word"
            Case ".xls", ".xlsx"
                Get_FileType = "Microsoft Excel"
            Case ".jpg", ".png", ".gif", ".tif", ".tiff"
                Get_FileType = "Graphic"
        End Select
    End Function
End Module
