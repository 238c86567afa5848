<ComClass(ComTest.ClassId, ComTest.InterfaceId, ComTest.EventsId)> _
Partial Public Class ComTest
    ' Sample visual basic class

#Region "COM GUIDs"
    ''' <summary>
    ''' These three GUIDs are handed to the ComClass attribute and identify the class, its default
    ''' interface and its events interface to COM clients; changing any of them changes the identity
    ''' that registered hosts use to find this class.
    ''' </summary>
    Public Const ClassId As String = "ce876ec6-e510-44c5-9306-231a65a5ed30"
    Public Const InterfaceId As String = "c2ae08a2-58cf-4170-858c-2d79968df46c"
    Public Const EventsId As String = "86a118ee-ac1e-4e43-ab07-abc027c9c4dc"
#End Region

    ' Freeform dummy logic:
    Public Function Get_Report_Stuff(ByVal passReport_Stuff As Report_Stuff) As Report_Stuff
        ' The return value starts as the caller's own object and is replaced only when the picker
        ' dialog closes with OK, so a cancelled dialog hands the input back unchanged.
        Get_Report_Stuff = passReport_Stuff
        ' Both ReportName and OutputType must be non-empty to skip the dialog; VB string
        ' comparison treats Nothing as "", so a null name or type also sends the call to the
        ' picker form.
        If Get_Report_Stuff.ReportName <> "" And Get_Report_Stuff.OutputType <> "" Then
            ' We have a report specifed....
            Load_The_Report(Get_Report_Stuff)
            ' Load, setup and processing run in this order on the same Report_Stuff instance, each
            ' call receiving the object the previous one worked on.
            Setup_Report(Get_Report_Stuff)
            Process_Report(Get_Report_Stuff, False)
        Else
            ' Need to find out what to do....
            Dim f As New frmReport
            ' With no report or no output type given, the picker form receives the caller's object
            ' and decides what to run.
            With f
                .Report_Info = passReport_Stuff
                If .ShowDialog() = DialogResult.OK Then
                    Get_Report_Stuff = .Report_Info
                End If
                .Dispose()
            End With
        End If
    End Function


    ''' <summary>
    ''' Copies the COM-visible properties into a fresh Report_Stuff, then routes on OutputType:
    ''' "initial load" only opens the connection, the two web-document types show or add a stored
    ''' file, a named report is run, printed, exported or prompted for, and anything else opens the
    ''' report picker; most routes end at skip_delete, where the autorun flag decides the cleanup.
    ''' </summary>
    Public Sub Execute_Report()
        Dim objReportData As New Report_Stuff
        Dim f As frmReport

        ' Decides the cleanup at skip_delete: False destroys the report object and returns, True
        ' leaves it alive and only repeats the temp sweep. For example, "Print with Dialog" leaves
        ' it False, while "Export" to C:\Out\a.pdf sets it True.
        Dim autorun As Boolean = False

        With objReportData
            .Application = Application
            .AutoSQL = AutoSQL
            .ConnectionString = ConnectionString


            ' The parsed form is what opens the connection below; the raw ConnectionString is only
            ' carried along.
            .ConnectionStringParsed = ParseConnectionString(.ConnectionString)
            .ConnectionStringSys = ConnectionStringSys
            .Copies = Copies
            .CustomReportLocation = CustomReportLocation
            .FriendlySelectSQL = FriendlySelectSQL
            .OutputDestination = OutputDestination
            .OutputType = OutputType
            .Parameters = Parameters
            .ReportGroup = ReportGroup
            .ReportLocation = ReportLocation
            .ReportName = ReportName
            .SelectSQL = SelectSQL
            .UserID = UserID
            ' ReportDocument and SqlConnection are reference types, so the local copy shares the
            ' instance's report object and connection; opening .SQLConn below opens m_cn, and that
            ' connection stays open for later calls.
            .ReportObject = ReportObject
            .SQLConn = SQLConn
            ' AutoRun stays False until a named report has been loaded.
            .AutoRun = False
            .WebDocumentID = WebDocumentID
            .EntityType = EntityType
            .EntityID = EntityID

            ' Any exception from these two calls is swallowed, so a missing per-user folder cannot
            ' stop the run.
            Try   ' Kill all of the old temporary files lying around....
                Kill_Temp_Rpt(System.IO.Path.GetTempPath, "*.rpt")
                ' The per-user folder is %APPDATA%\CompanyName\AssemblyName\UserID\; for UserID
                ' "42" that is ...\AssemblyName\42\.
                Kill_Temp_Rpt(Environ("APPDATA") & "\" & My.Application.Info.CompanyName & _
                              "\" & My.Application.Info.AssemblyName & "\" & .UserID & "\", "*.rpt")
            Catch ex As Exception

            End Try

            Try
                ' The shared report object is disposed and rebuilt; if the Crystal runtime cannot
                ' construct one, the user is told and control jumps to skip_delete with autorun
                ' still False.
                .ReportObject.Dispose()
                .ReportObject = New CrystalDecisions.CrystalReports.Engine.ReportDocument
            Catch
                Bad_Crystal()  ' Can't create a report object... Problem with Crystal Reports
                GoTo skip_delete
            End Try
            ' The confirmation values are copied only once a report object exists; the picker
            ' route later overrides them.
            .ConfirmationMessage = ConfirmationMessage
            .ConfirmationResult = ConfirmationResult
            m_Report_Info = objReportData

            ' Check_Log_File is called before the first Debug_to_Log of this run.
            Check_Log_File(objReportData)
            Debug_to_Log("Invoked Report Interface", objReportData)

            ' This second pass sits outside any Try, so an exception here reaches the COM caller;
            ' the per-user folder is also given a *.pdf pattern, which the system temp folder is
            ' not.
            Kill_Temp_Rpt(System.IO.Path.GetTempPath, "*.rpt")
            Kill_Temp_Rpt(Environ("APPDATA") & "\" & My.Application.Info.CompanyName & _
                          "\" & My.Application.Info.AssemblyName & "\" & .UserID & "\", "*.rpt")
            Kill_Temp_Rpt(Environ("APPDATA") & "\" & My.Application.Info.CompanyName & _
                         "\" & My.Application.Info.AssemblyName & "\" & .UserID & "\", "*.pdf")


            ' A connection left open by an earlier call is reused as it is, keeping its old
            ' connection string even if ConnectionString has changed since.
            If .SQLConn.State <> ConnectionState.Open Then
                .SQLConn.ConnectionString = .ConnectionStringParsed
                Debug_to_Log("About to open SQL Connection with '" & Hide_Password(.ConnectionStringParsed) & "'", objReportData)
                .SQLConn.Open()
                Debug_to_Log("We opened SQL Connection with '" & Hide_Password(.ConnectionStringParsed) & "'", objReportData)
            Else
                Debug_to_Log("SQL Connections is already open as '" & Hide_Password(.SQLConn.ConnectionString) & "'", objReportData)
            End If
            ' "initial load" matches in any letter case; the method returns before skip_delete, so
            ' nothing is destroyed. A null OutputType makes ToLower throw, which the empty Catch
            ' absorbs.
            Try
                If .OutputType.ToLower = "initial load" Then
                    Debug_to_Log("Doing initial load and now going to exit", objReportData)
                    ' Only the local copy is cleared; the instance's OutputType property keeps
                    ' "initial load".
                    .OutputType = ""
                    Exit Sub
                End If
            Catch

            End Try
            Dim SQL As String = ""
            ' One frmReport instance serves the statements, parameter and picker routes below.
            f = New frmReport

            ' Begin looking for special output types
            Try
                ' Matched case-insensitively; a null OutputType throws here, is swallowed, and
                ' normal processing continues.
                Select Case .OutputType.ToLower
                    ' Shows a stored document, then jumps to skip_delete with autorun False, so
                    ' the report object is destroyed.
                    Case "display web document"
                        Dim objWebDocument As New WebDocument_Stuff
                        objWebDocument.Report_Info = objReportData
                        Debug_to_Log("About to set WebDocument ID to " & WebDocumentID, objReportData)
                        objWebDocument.WebDocumentID = WebDocumentID
                        View_WebDocument(objWebDocument)
                        GoTo skip_delete
                    ' Builds the document description from this instance's properties and shows it
                    ' in a modal drag-and-drop form; the form's result is not read, and the report
                    ' object is destroyed at skip_delete.
                    Case "add web document"
                        Dim objWebDocument As New WebDocument_Stuff
                        objWebDocument.Report_Info = objReportData
                        Debug_to_Log("About to set WebDocument ID to " & WebDocumentID, objReportData)
                        objWebDocument.WebDocumentType = WebDocumentType
                        objWebDocument.EntityType = EntityType
                        objWebDocument.EntityRef = EntityRef
                        objWebDocument.EntityID = EntityID
                        objWebDocument.FileType = FileType
                        objWebDocument.Comment = Comment
                        Dim f1 As New frmDragDrop
                        With f1
                            .WebDocument = objWebDocument
                            .ShowDialog()
                            .Dispose()
                        End With
                        GoTo skip_delete
                    Case Else
                        Debug_to_Log("Proceeding with normal report processing...", objReportData)
                End Select

            Catch ex As Exception

            End Try
            ' End looking for special output types
            If .ReportName <> "" And .OutputType <> "" Then
                ' We have a report specified

                Select Case .OutputType
                    ' Unlike the earlier checks, these names must match case exactly; the two
                    ' print types leave autorun False so the report is destroyed at the end, while
                    ' every other type keeps it alive.
                    Case "Print with Dialog", "Print No Dialog"
                        autorun = False
                    Case Else
                        autorun = True

                End Select
                ' The report object is rebuilt again right before loading, so whatever the
                ' special-output step left in it is discarded.
                Try
                    .ReportObject.Close()
                    .ReportObject.Dispose()
                    GC.Collect()
                    .ReportObject = New CrystalDecisions.CrystalReports.Engine.ReportDocument
                Catch
                    Bad_Crystal()  ' Can't create a report object... Problem with Crystal Reports
                    GoTo skip_delete
                End Try
                ' Test_Custom_Params runs on the freshly loaded report before AutoRun is set.
                Load_The_Report(objReportData)

                Test_Custom_Params(objReportData)
                .AutoRun = True

                ' Looks like we have an output type of "EXPORT".
                ' We will destroy the ability to print to the default
                ' printer because that will cause problems when running
                ' from the scheduler.
                If OutputType = "Export" And OutputDestination > "" Then
                    ' We can assume that we are going into a PDF.  Now
                    If InStr(LCase(OutputDestination), "myreceipttoorder.pdf") > 0 Then
                        ' This block is reached only when the instance's OutputType is exactly
                        ' "Export" and OutputDestination is non-empty (> "" holds for any
                        ' non-empty string). InStr works on the lowered destination, so
                        ' "C:\Out\MyReceiptToOrder.pdf" also resets autorun and the report is
                        ' destroyed at the end.
                        autorun = False
                    End If
                    Dim ds As New DataSet
                    ' The name is lowered first, so "rptARStatements.rpt" also takes the
                    ' statements route.
                    Select Case LCase(ReportName)
                        Case "rptarstatements.rpt"
                            ' If several tblReport rows share the file name, the loop keeps the ID
                            ' of the last row read.
                            Dim lngReportID As Long = 0
                            Dim ds1 As New DataSet
                            ' We have an ar statement report set. We will use this if we don't
                            ' have the report set for statements set.
                            SQL = "Select reportid from tblReport Where FileName='" & _
                                Replace(ReportName, "'", "''") & "'"
                            Get_Dataset(ds, SQL, objReportData)
                            If ds.Tables(0).Rows.Count > 0 Then
                                For Each dr As DataRow In ds.Tables(0).Rows
                                    lngReportID = CLng(dr.Item("ReportID"))
                                Next
                            Else
                                ' We don't have a valid report so let's throw a 
                                ' message and exit
                                MsgBox("We don't have a valid statement reports set! Please contact LANVERO!")
                                ' Returning here skips skip_delete, so the report object is
                                ' neither destroyed nor followed by the final sweep.
                                Exit Sub
                            End If
                            ' Now decide if we need to replace the statements file
                            Try
                                ' Swaps the instance's ReportName for the statements file stored
                                ' in tblFoodBank; the last row wins, and any failure (such as CStr
                                ' on a DBNull) is swallowed, keeping the original name. The
                                ' property keeps the new value for later calls on this instance.
                                SQL = "Select ARStatementsFile from tblFoodBank"
                                Get_Dataset(ds1, SQL, objReportData)
                                If ds1.Tables(0).Rows.Count > 0 Then
                                    For Each dr As DataRow In ds1.Tables(0).Rows
                                        ReportName = CStr(dr.Item("ARStatementsFile"))
                                    Next
                                End If
                            Catch
                            End Try
                            ' Now reload the report ID based upon the report value
                            ' we just pulled....
                            SQL = "Select reportid from tblReport Where FileName='" & _
                              Replace(ReportName, "'", "''") & "'"
                            ' Looks the report ID up again under the possibly replaced name and
                            ' copies that name into the local copy, so the dialog works on the
                            ' statements file.
                            Get_Dataset(ds, SQL, objReportData)
                            If ds.Tables(0).Rows.Count > 0 Then
                                For Each dr As DataRow In ds.Tables(0).Rows
                                    lngReportID = CLng(dr.Item("ReportID"))
                                    .ReportName = ReportName
                                Next
                            Else
                                ' We don't have a valid report so let's throw a 
                                ' message and exit
                                MsgBox("We don't have a valid statement reports set! Please contact LANVERO!")
                                Exit Sub
                            End If
                            Load_The_Report(objReportData)
                            ' The statements dialog always ends the method, so autorun and
                            ' skip_delete are never reached on this route.
                            With f
                                .Report_Info = objReportData
                                .ReportID = lngReportID
                                .IsStatements = True
                                If .ShowDialog() = DialogResult.OK Then
                                    objReportData = .Report_Info
                                End If
                                .Dispose()
                            End With
                            ds1.Clear()
                            ds1.Dispose()
                            GC.Collect()
                            Exit Sub
                        ' Every named export goes straight to processing, and then falls through
                        ' to skip_delete with autorun True unless the receipt-to-order destination
                        ' reset it.
                        Case "rptagencyinvoice.rpt", "rptdonorreceipt.rpt", "rptcreditmemo.rpt", _
                            "rptorderhardcopy.rpt", "rptpoform.rpt", "rptprereceipt.rpt"
                            Process_Report(objReportData, False)
                        Case Else
                            Process_Report(objReportData, False)
                    End Select
                    ds.Clear()
                    ds.Dispose()
                    GC.Collect()
                Else
                    ' We test to see if the report is set up for parameters, otherwise we
                    ' will simply open the standard frmReport form.
                    SQL = "Select count(SortSelect) as Qty, tblReport.ReportID from tblReportDet inner join tblReport on tblReportDet.ReportID=tblReport.ReportID where tblReport.FileName='" & _
                                    Replace(objReportData.ReportName, "'", "''") & "' and tblReportDet.SortSelect like 'Param%' group by tblReport.ReportID"
                    ' The query counts each report's detail rows whose SortSelect begins with
                    ' "Param". No rows means the file has no such rows, or is not in tblReport at
                    ' all.
                    Dim ds As New DataSet
                    Get_Dataset(ds, SQL, objReportData)
                    If ds.Tables(0).Rows.Count = 0 Then
                        ' We got nothing so we will run the report - no matter what
                        SQL = "Select  top 1 tblReport.ReportID from tblReport where tblReport.FileName='" & _
                                    Replace(objReportData.ReportName, "'", "''") & "'"
                        Dim ds1 As New DataSet
                        Get_Dataset(ds1, SQL, objReportData)
                        ' DoEvents lets the host's pending window messages run before the report
                        ' is processed.
                        System.Windows.Forms.Application.DoEvents()
                        For Each dr As DataRow In ds1.Tables(0).Rows
                            With f
                                .Report_Info = objReportData
                                ' The form is given the report ID but is not shown; processing
                                ' uses the local copy directly.
                                .ReportID = CLng(dr.Item("ReportID"))
                            End With
                            System.Windows.Forms.Application.DoEvents()
                            Process_Report(objReportData, False)

                        Next
                        ds1.Clear()
                        ds1.Dispose()
                        GC.Collect()
                    Else
                        ' We have an entry to display....
                        For Each dr As DataRow In ds.Tables(0).Rows
                            ' The column is aliased Qty; DataTable column lookup is
                            ' case-insensitive, so "qty" finds it. The comparison is late-bound on
                            ' the Object value.
                            If dr.Item("qty") = 0 Then
                                ' We won't allow the parameters
                                With f
                                    .Report_Info = objReportData
                                    .ReportID = CLng(dr.Item("ReportID"))
                                End With
                                System.Windows.Forms.Application.DoEvents()
                                Process_Report(objReportData, False)
                            Else
                                ' A report with parameter rows opens the parameter dialog; the
                                ' Exit Sub after the loop skips skip_delete on this route.
                                With f
                                    .Report_Info = objReportData
                                    .ReportID = CLng(dr.Item("ReportID"))
                                    If .ShowDialog() = DialogResult.OK Then
                                        objReportData = .Report_Info
                                    End If
                                End With
                            End If

                        Next
                        f.Dispose()
                        ds.Clear()
                        ds.Dispose()
                        GC.Collect()
                        Exit Sub
                    End If
                    ' Reached only on the no-parameter route, which then falls to skip_delete with
                    ' autorun True.
                    ds.Clear()
                    ds.Dispose()
                    GC.Collect()
                    ' End look for parameters
                End If

            Else

                ' Not set up so we can assume that no information is 
                ' available and that we need to set using the frmReport form
                .AutoRun = False
                ' The picker always starts with a blank confirmation and a True result, replacing
                ' whatever the caller set.
                .ConfirmationMessage = ""
                .ConfirmationResult = True
                Debug_to_Log("About to create frmReportDialog", objReportData)
                Debug_to_Log("Created frmReportDialog", objReportData)
                f.Report_Info = objReportData
                Debug_to_Log("Passed report stuff to form", objReportData)
                Debug_to_Log("About to display report form to choose report", objReportData)
                ' If the user confirms, the form's Report_Stuff replaces the local copy; autorun
                ' is still False, so that report is destroyed at skip_delete.
                If f.ShowDialog() = DialogResult.OK Then
                    objReportData = f.Report_Info
                    Debug_to_Log("frmReportDialog was OK", objReportData)
                Else
                    Debug_to_Log("frmReportDialog failed!", objReportData)
                End If
                f.Dispose()
                Debug_to_Log("Done with VB.NET procedure", objReportData)
            End If
        End With  ' if report name and output type are set or if
        ' we need to show the report manager screen

skip_delete:

        ' The local reference is cleared only after DestroyReport, and any exception in this block
        ' is swallowed so the COM caller never sees it.
        Try
            If autorun = False Then
                DestroyReport(objReportData)
                objReportData = Nothing
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        ' Only the autorun True routes get here; their report object stays alive in the instance's
        ' ReportObject, and the final sweep covers *.rpt alone.
        Kill_Temp_Rpt(System.IO.Path.GetTempPath, "*.rpt")
        Kill_Temp_Rpt(Environ("APPDATA") & "\" & My.Application.Info.CompanyName & _
                            "\" & My.Application.Info.AssemblyName & "\" & _
                            objReportData.UserID & "\", "*.rpt")
    End Sub

    ' Exposed properties of the report object
    Public Property Application() As String
        Get
            Application = m_Application
        End Get
        Set(ByVal value As String)
            m_Application = value
        End Set
    End Property
    Private m_Application As String

    Public Property ReportName() As String
        Get
            ReportName = m_ReportName
        End Get
        Set(ByVal value As String)
            m_ReportName = value
        End Set
    End Property
    Private m_ReportName As String

    Public Property Copies() As Integer
        Get
            Copies = m_Copies
        End Get
        Set(ByVal value As Integer)
            m_Copies = value
        End Set
    End Property
    Private m_Copies As Integer

    ''' <summary>
    ''' The values tested are "initial load", "display web document" and "add web document" in any
    ''' case, and "Print with Dialog", "Print No Dialog" and "Export" in exact case.
    ''' </summary>
    Public Property OutputType() As String
        Get
            OutputType = m_OutputType
        End Get
        Set(ByVal value As String)
            m_OutputType = value
        End Set
    End Property
    Private m_OutputType As String

    Public Property OutputDestination() As String
        Get
            OutputDestination = m_OutputDestination
        End Get
        Set(ByVal value As String)
            m_OutputDestination = value
        End Set
    End Property
    Private m_OutputDestination As String

    Public Property ReportGroup() As String
        Get
            ReportGroup = m_ReportGroup
        End Get
        Set(ByVal value As String)
            m_ReportGroup = value
        End Set
    End Property
    Private m_ReportGroup As String

    Public Property SelectSQL() As String
        Get
            SelectSQL = m_SelectSQL
        End Get
        Set(ByVal value As String)
            m_SelectSQL = value
        End Set
    End Property
    Private m_SelectSQL As String

    Public Property FriendlySelectSQL() As String
        Get
            FriendlySelectSQL = m_FriendlySelectSQL
        End Get
        Set(ByVal value As String)
            m_FriendlySelectSQL = value
        End Set
    End Property
    Private m_FriendlySelectSQL As String

    Public Property Parameters() As String
        Get
            Parameters = m_Parameters
        End Get
        Set(ByVal value As String)
            m_Parameters = value
        End Set
    End Property
    Private m_Parameters As String

    Public Property AutoSQL() As String
        Get
            AutoSQL = m_AutoSQL
        End Get
        Set(ByVal value As String)
            m_AutoSQL = value
        End Set
    End Property
    Private m_AutoSQL As String

    Public Property ConnectionString() As String
        Get
            ConnectionString = m_ConnectionString
        End Get
        Set(ByVal value As String)
            m_ConnectionString = value
        End Set
    End Property
    Private m_ConnectionString As String

    Public Property ConnectionStringSys() As String
        Get
            ConnectionStringSys = m_ConnectionStringSys
        End Get
        Set(ByVal value As String)
            m_ConnectionStringSys = value
        End Set
    End Property
    Private m_ConnectionStringSys As String

    Public Property ReportLocation() As String
        Get
            ReportLocation = m_ReportLocation
        End Get
        Set(ByVal value As String)
            m_ReportLocation = value
        End Set
    End Property
    Private m_ReportLocation As String

    Public Property CustomReportLocation() As String
        Get
            CustomReportLocation = m_CustomReportLocation
        End Get
        Set(ByVal value As String)
            m_CustomReportLocation = value
        End Set
    End Property
    Private m_CustomReportLocation As String

    ''' <summary>
    ''' Also used as a folder name under %APPDATA% for temp files and written documents.
    ''' </summary>
    Public Property UserID() As String
        Get
            UserID = m_UserID
        End Get
        Set(ByVal value As String)
            m_UserID = value
        End Set
    End Property
    Private m_UserID As String

    Public Property ReportUseID() As String
        Get
            ReportUseID = m_ReportUseID
        End Get
        Set(ByVal value As String)
            m_ReportUseID = value
        End Set
    End Property
    Private m_ReportUseID As String

    ''' <summary>
    ''' View_WebDocument reads this through Val, so "12abc" becomes 12 and non-numeric text becomes
    ''' 0.
    ''' </summary>
    Public Property WebDocumentID() As String
        Get
            WebDocumentID = m_WebDocumentID
        End Get
        Set(ByVal value As String)
            m_WebDocumentID = value
        End Set
    End Property
    Private m_WebDocumentID As String
    Private objReport As Report_Stuff
    Private objWebDocument As WebDocument_Stuff

    Public Property OutputOptions() As String
        Get
            OutputOptions = m_OutputOptions
        End Get
        Set(ByVal value As String)
            m_OutputOptions = value
        End Set
    End Property
    Private m_OutputOptions As String

    Public Property ConnectionStringParsed() As String
        Get
            ConnectionStringParsed = m_ConnectionStringParsed
        End Get
        Set(ByVal value As String)
            m_ConnectionStringParsed = value
        End Set
    End Property
    Private m_ConnectionStringParsed As String

    Public Property ReportObject() As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Get
            ReportObject = m_ReportObject
        End Get
        Set(ByVal value As CrystalDecisions.CrystalReports.Engine.ReportDocument)
            m_ReportObject = value
        End Set
    End Property
    ''' <summary>
    ''' Created along with the instance, so the first Dispose in Execute_Report has an object unless
    ''' the caller assigns Nothing.
    ''' </summary>
    Private m_ReportObject As New CrystalDecisions.CrystalReports.Engine.ReportDocument

    Public Property SQLConn() As System.Data.SqlClient.SqlConnection
        Get
            SQLConn = m_cn
        End Get
        Set(ByVal value As System.Data.SqlClient.SqlConnection)
            m_cn = value
        End Set
    End Property
    ''' <summary>
    ''' Starts with no connection string; Execute_Report fills it in only while the connection is
    ''' not open.
    ''' </summary>
    Private m_cn As New System.Data.SqlClient.SqlConnection

    Public Property DebugFile() As String
        Get
            DebugFile = m_DebugFile
        End Get
        Set(ByVal value As String)
            m_DebugFile = value
        End Set
    End Property
    Private m_DebugFile As String

    Public Property ConfirmationMessage() As String
        Get
            ConfirmationMessage = m_ConfirmationMessage
        End Get
        Set(ByVal value As String)
            m_ConfirmationMessage = value
        End Set
    End Property
    Private m_ConfirmationMessage As String

    ''' <summary>
    ''' Defaults to False until the caller sets it; after a run it reads that run's answer in frmConfirm.
    ''' </summary>
    Public Property ConfirmationResult() As Boolean
        Get
            If Not m_Report_Info Is Nothing Then m_ConfirmationResult = m_Report_Info.ConfirmationResult
            ConfirmationResult = m_ConfirmationResult
        End Get
        Set(ByVal value As Boolean)
            m_Report_Info = Nothing
            m_ConfirmationResult = value
        End Set
    End Property
    Private m_ConfirmationResult As Boolean

    Private m_AutoRun As Boolean

    Private m_BaseReportSelectSQL As String

    Public Property WebDocumentType() As String
        Get
            WebDocumentType = m_WebDocumentType
        End Get
        Set(ByVal value As String)
            m_WebDocumentType = value
        End Set
    End Property
    Private m_WebDocumentType As String


    Public Property EntityRef() As String
        Get
            EntityRef = m_EntityRef
        End Get
        Set(ByVal value As String)
            m_EntityRef = value
        End Set
    End Property
    Private m_EntityRef As String

    Public Property EntityID() As String
        Get
            EntityID = m_EntityID
        End Get
        Set(ByVal value As String)
            m_EntityID = value
        End Set
    End Property
    Private m_EntityID As String

    Public Property EntityType() As String
        Get
            EntityType = m_EntityType
        End Get
        Set(ByVal value As String)
            m_EntityType = value
        End Set
    End Property
    Private m_EntityType As String

    Public Property FileName() As String
        Get
            FileName = m_FileName
        End Get
        Set(ByVal value As String)
            m_FileName = value
        End Set
    End Property
    Private m_FileName As String

    Public Property FileType() As String
        Get
            FileType = m_FileType
        End Get
        Set(ByVal value As String)
            m_FileType = value
        End Set
    End Property
    Private m_FileType As String

    Public Property Comment() As String
        Get
            Comment = m_Comment
        End Get
        Set(ByVal value As String)
            m_Comment = value
        End Set
    End Property
    Private m_Comment As String

    Private m_Report_Info As Report_Stuff

    ''' <summary>
    ''' Creates and disposes a throwaway report document; if construction fails, On Error sends
    ''' control to L0, which tells the user.
    ''' </summary>
    Public Sub Test_Crystal()
        On Error GoTo L0
        Dim new_report As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        new_report.Dispose()
        Exit Sub
L0:
        Bad_Crystal()
    End Sub

    ''' <summary>
    ''' Execute_Report shows this whenever it cannot dispose or rebuild the shared report object.
    ''' </summary>
    Public Sub Bad_Crystal()
        MsgBox("We can't create a Crystal Reports document! Please make sure that the Crystal Reports Runtime is properly installed on this PC!")
    End Sub

    ''' <summary>
    ''' Disposes the report's tables, closes the report and then disposes it; a failure in the first
    ''' two steps skips the dispose, and every failure is logged instead of thrown. The ByRef
    ''' argument itself is never reassigned.
    ''' </summary>
    Public Sub DestroyReport(ByRef passreport_stuff As Report_Stuff)
        Debug_to_Log("About to Destroy Report Object...", passreport_stuff)
        Try
            passreport_stuff.ReportObject.Database.Tables.Dispose()
            passreport_stuff.ReportObject.Close()
            Debug_to_Log("Closed Report Object...", passreport_stuff)
            Try
                passreport_stuff.ReportObject.Dispose()
                Debug_to_Log("Disposed of Report Object...", passreport_stuff)
            Catch ex As Exception
                Debug_to_Log("Unable to Dispose of Report Object...", passreport_stuff)
            End Try
        Catch ex As Exception
            Debug_to_Log("Unable to close Report Object...", passreport_stuff)
        End Try

    End Sub

    ''' <summary>
    ''' Fetches one tblWebDocument row by numeric ID, writes its BinaryData into the user's folder
    ''' under the stored FileName, then asks Open_File to open it.
    ''' </summary>
    Public Sub View_WebDocument(ByRef WebDocument As WebDocument_Stuff)
        Debug_to_Log("Made it to View_WebDocument routine", WebDocument.Report_Info)
        Dim ds As New DataSet
        Dim sql As String = "Select * from tblWebDocument where WebDocumentID=" & _
                  Val(WebDocument.WebDocumentID)
        Get_Dataset(ds, sql, WebDocument.Report_Info)
        Debug_to_Log(ds.Tables(0).Rows.Count & " rows for " & sql, WebDocument.Report_Info)
        ' Zero or several matching rows write and open nothing, with only the log line to show for
        ' it.
        If ds.Tables(0).Rows.Count = 1 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                ' GetFullPath resolves ".." segments before the checks below. A FileName of
                ' "..\x.pdf" resolves into the base folder, fails the user-folder prefix test and
                ' is skipped; a UserID of "..\other" fails the base-folder test; an empty FileName
                ' resolves to the folder itself and fails the length test.
                Dim strBaseFolder As String = System.IO.Path.GetFullPath(Environ("APPDATA") & "\" & My.Application.Info.CompanyName & _
                   "\" & My.Application.Info.AssemblyName & "\")
                Dim strUserFolder As String = System.IO.Path.GetFullPath(strBaseFolder & _
                WebDocument.Report_Info.UserID & "\")
                Dim strFileName As String = System.IO.Path.GetFullPath(strUserFolder & CStr(dr.Item("FileName")))
                If Not strUserFolder.StartsWith(strBaseFolder, StringComparison.OrdinalIgnoreCase) OrElse _
                   Not strFileName.StartsWith(strUserFolder, StringComparison.OrdinalIgnoreCase) OrElse _
                   strFileName.Length <= strUserFolder.Length Then
                    Debug_to_Log("Document path '" & strFileName & "' is outside the document folder", WebDocument.Report_Info)
                    Continue For
                End If
                Debug_to_Log("About to write to '" & strFileName & "'", WebDocument.Report_Info)
                ' FileMode.Create overwrites any existing file of the same name.
                ' The stream is closed at End Using, before opening, even when the write fails, so
                ' the written bytes are flushed and the file handle is released.
                Using objWriter As New System.IO.FileStream(strFileName, _
                                          System.IO.FileMode.Create, _
                                              System.IO.FileAccess.Write)
                    Dim barrOutput() As Byte
                    ' The column value must hold a byte array; it is converted implicitly from Object.
                    barrOutput = dr.Item("BinaryData")
                    objWriter.Write(barrOutput, 0, barrOutput.Length)
                End Using
                Debug_to_Log("Wrote '" & strFileName & "'", WebDocument.Report_Info)
                Try
                    ' If opening fails, the user sees the path, and the written file is left in
                    ' place.
                    Open_File(strFileName)
                Catch
                    MsgBox("Can't open '" & strFileName & "'")
                End Try

            Next
        End If
        ' The DataSet is disposed once, after every row has been handled.
        ds.Dispose()
    End Sub

End Class
