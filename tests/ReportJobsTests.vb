' Tests run ComTest through its other OutputType jobs: the initial load, showing and adding web
' documents, export, print and preview of a named report, the viewer's export buttons, the
' confirmation prompt, Get_Report_Stuff and the debug log. Each instance makes its own work folder
' under APPDATA, with "reports" and "custom" subfolders. Run points a ComTest at the test database
' and those folders, optionally scripts one form through Dialogs, calls Execute_Report and returns
' the message texts shown. SeedSales and Sales set up one report with two subreports, and
' AssertShows checks every rendering of it, whether PDF, printout, viewer text, Excel or HTML.
Imports System.IO
Imports System.Linq
Imports Xunit
Imports clsReportInterface
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

''' <summary>Part 001's jobs, each run from ComTest as a host drives it.</summary>
Public Class ReportJobsTests
    Private ReadOnly db As New TestDb
    ''' <summary>
    ''' Environ is the Visual Basic runtime lookup of an environment variable. The GUID keeps each
    ''' instance's work folder apart from every other.
    ''' </summary>
    Private ReadOnly work As String = Path.Combine(Environ("APPDATA"), "jobs-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly reports As String = Path.Combine(work, "reports")
    Private ReadOnly custom As String = Path.Combine(work, "custom")

    ''' <summary>
    ''' CreateDirectory also creates the missing work folder above each subfolder.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(reports)
        Directory.CreateDirectory(custom)
    End Sub

    <Fact>
    Public Sub InitialLoadOpensTheDatabaseAndLeavesItOpen()
        ' The odd casing of "Initial LOAD" here, "Initial Load" and "display web document"
        ' elsewhere shows the tests expect output types to match regardless of case.
        Dim report As New ComTest With {.ConnectionString = db.ConnectionString, .UserID = "tester", .OutputType = "Initial LOAD"}
        report.Execute_Report()
        ' The connection must still be open after the run, because the Get_Report_Stuff test hands
        ' this same SQLConn on to other runs.
        Assert.Equal(ConnectionState.Open, report.SQLConn.State)
        Assert.Contains("Data Source=" & db.Path, report.SQLConn.ConnectionString)
    End Sub

    <Fact>
    Public Sub DisplayWebDocumentWritesTheStoredBytesToTheUserFolderAndOpensThem()
        ' 3000 bytes cycle through every value from 0 to 255, so any text conversion on the way
        ' would change the file.
        Dim bytes As Byte() = Enumerable.Range(0, 3000).Select(Function(i) CByte(i Mod 256)).ToArray()
        db.Exec("INSERT INTO tblWebDocument (WebDocumentID, FileName, BinaryData) VALUES (7, 'letter.pdf', ?)", bytes)
        Dim file As String = Path.Combine(UserFolder("viewer"), "letter.pdf")
        ' Mono's shell opens no document ("Access denied"), so Open_File fails and the user is told.
        Assert.Equal({"Can't open '" & file & "'"}, Run(New ComTest With {.UserID = "viewer", .OutputType = "Display Web Document", .WebDocumentID = "7"}))
        ' The bytes are on disk even though opening them failed, so the write has to come before
        ' the open.
        Assert.Equal(bytes, IO.File.ReadAllBytes(file))
    End Sub

    <Fact>
    Public Sub DisplayWebDocumentWritesNothingOutsideTheUserFolderNorForAMissingRow()
        ' The stored FileName tries to climb out of the user's folder with "..\".
        db.Exec("INSERT INTO tblWebDocument (WebDocumentID, FileName, BinaryData) VALUES (8, '..\escape.pdf', ?)", New Byte() {1, 2, 3})
        Assert.Empty(Run(New ComTest With {.UserID = "viewer", .OutputType = "display web document", .WebDocumentID = "8"}))
        Assert.Empty(Run(New ComTest With {.UserID = "viewer", .OutputType = "display web document", .WebDocumentID = "9"}))
        ' UserFolder("") is the parent clsReportInterface folder, because Path.Combine skips an
        ' empty segment; escape.pdf must not appear there.
        Assert.False(File.Exists(Path.Combine(UserFolder(""), "escape.pdf")))
    End Sub

    <Fact>
    Public Sub AddWebDocumentStoresTheChosenFileAndReopensWhereTheUserLeftOff()
        db.Exec("INSERT INTO tblAgency (AgencyID, AgencyRef, AgencyName) VALUES (5, 'A005', 'Northside Pantry')")
        Dim docs As String = Directory.CreateDirectory(Path.Combine(work, "docs")).FullName
        Dim bytes As Byte() = Enumerable.Range(0, 4096).Select(Function(i) CByte(i * 7 Mod 256)).ToArray()
        File.WriteAllBytes(Path.Combine(docs, "contract.pdf"), bytes)
        File.WriteAllBytes(Path.Combine(docs, "note.doc"), New Byte(99) {})
        File.WriteAllText(Path.Combine(docs, "readme.txt"), "not a document")
        ' A fresh user's My.Settings, whose saved folder has been deleted since: the list starts where it is.
        Dim settings = CType(GetType(ComTest).Assembly.GetType("clsReportInterface.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        settings.Reset()
        settings("DirImport") = Path.Combine(work, "gone")
        Dim title As String = Nothing, listed As String() = Nothing, size As Size, folder As String = Nothing
        ' The first run sets the form size and folder that the second run must find again. The
        ' file list is expected to show only document files, so readme.txt is left out.
        Run(AddDocument(), "frmDragDrop", Sub(f)
                                              title = f.Text
                                              f.Size = New Size(640, 480)
                                              Find(Of VB6.DirListBox)(f, "DirListBox1").Path = docs
                                              Dim files = Find(Of VB6.FileListBox)(f, "FileListBox1")
                                              listed = files.Items.Cast(Of String).ToArray()
                                              files.SelectedItem = "contract.pdf"
                                              Find(Of TextBox)(f, "txtComment").Text = "Signed contract"
                                              Find(Of Button)(f, "cmdAdd").PerformClick()
                                          End Sub)
        ' The second run only reads what was remembered and then presses Add.
        Run(AddDocument(), "frmDragDrop", Sub(f)
                                              size = f.Size
                                              folder = Find(Of VB6.DirListBox)(f, "DirListBox1").Path
                                              Find(Of VB6.FileListBox)(f, "FileListBox1").SelectedItem = "note.doc"
                                              Find(Of Button)(f, "cmdAdd").PerformClick()
                                          End Sub)
        Assert.Equal("Attach files for Agency Northside Pantry - A005", title)
        Assert.Equal({"contract.pdf", "note.doc"}, listed)
        Assert.Equal(New Size(640, 480), size)
        Assert.Equal(docs, folder)
        Dim row As DataRow = db.Table("SELECT * FROM tblWebDocument").Rows.Cast(Of DataRow).Single()
        ' FileExtension has no leading dot, FileType is "Adobe Acrobat" for a pdf, UserName comes
        ' from UserID and Comment comes from the text box.
        Assert.Equal({"Contract", "A005", "5", "contract.pdf", "pdf", "Agency", "Adobe Acrobat", "clerk", "Signed contract"},
                     {"WebDocumentType", "EntityRef", "EntityID", "FileName", "FileExtension", "EntityType", "FileType", "UserName", "Comment"}.Select(Function(c) CStr(row(c))))
        Assert.Equal(Today, CDate(row("UploadDate")).Date)
        ' Displaying the stored row writes the exact uploaded bytes back into clerk's folder.
        Run(New ComTest With {.UserID = "clerk", .OutputType = "display web document", .WebDocumentID = CStr(row("WebDocumentID"))})
        Assert.Equal(bytes, File.ReadAllBytes(Path.Combine(UserFolder("clerk"), "contract.pdf")))
    End Sub

    <Fact>
    Public Sub NamedReportIsExportedPrintedAndPreviewedAsTheCodeSetItUp()
        SeedSales()
        Dim pdf As String = Path.Combine(work, "sales.pdf")
        Assert.Empty(Run(Sales("Export", pdf)))
        AssertShows(PdfText(pdf))
        ' Two copies sent to "Office Laser" are expected to produce two printout files.
        Assert.Empty(Run(Sales("Print No Dialog", "Office Laser", 2)))
        Dim printed As String() = Directory.GetFiles(Environ("CRYSTAL_PRINT_DIR"), "Office Laser-*.txt")
        Assert.Equal(2, printed.Length)
        AssertShows(File.ReadAllText(printed(0)))
        AssertShows(File.ReadAllText(printed(1)))
        ' The default printer's existing printouts are counted first so the three new ones can be
        ' checked.
        Dim preset As Decimal, defaults As Integer = Directory.GetFiles(Environ("CRYSTAL_PRINT_DIR"), "Default-*.txt").Length
        ' The Copies spin box sits inside the control whose text is "Copies". Its preset must
        ' equal the Copies property (2) before the test raises it to 3 and presses OK.
        Assert.Empty(Run(Sales("Print with Dialog", "", 2), "Print", Sub(f)
                                                                      Dim copies As NumericUpDown = f.Controls.Cast(Of Control).Single(Function(c) c.Text = "Copies").Controls.OfType(Of NumericUpDown).Single()
                                                                      preset = copies.Value
                                                                      copies.Value = 3
                                                                      f.Controls.OfType(Of Button).Single(Function(b) b.Text = "OK").PerformClick()
                                                                  End Sub))
        Assert.Equal(2D, preset)
        ' With no printers here the dialog's printer is the default one.
        Assert.Equal(defaults + 3, Directory.GetFiles(Environ("CRYSTAL_PRINT_DIR"), "Default-*.txt").Length)
        ' Preview opens frmViewReport, titled from tblReport's Description "Monthly Sales" rather
        ' than the file's own "Sales" title.
        Assert.Empty(Run(Sales("Preview")))
        Dim view As Form = OpenForm("frmViewReport")
        Assert.Equal("Monthly Sales", view.Text)
        ' The viewer's first child control carries the rendered text that AssertShows reads.
        AssertShows(Find(Of Control)(view, "rptViewer").Controls(0).Text)
        view.Close()
    End Sub

    <Fact>
    Public Sub CustomCopyWinsAndAMainParameterGetsOneParamRow()
        ' This tblReport row has no Description.
        db.Exec("INSERT INTO tblReport (ReportID, FileName) VALUES (2, 'rptStock.rpt')")
        File.WriteAllLines(Path.Combine(reports, "rptStock.rpt"), {"Title=Standard Stock", "Formula={tblLog.LogType} = 'OUT'"})
        ' The custom copy wins over the standard one, with title Custom Stock and formula 'IN'.
        ' Its Warehouse parameter defaults to Main, but the run's "Warehouse=East" overrides it.
        File.WriteAllLines(Path.Combine(custom, "rptStock.rpt"), {"Title=Custom Stock", "Author=Stock Desk", "Formula={tblLog.LogType} = 'IN'",
            "Parameter=Warehouse|StringParameter|Warehouse name|Main"})
        Dim txt As String = Path.Combine(work, "stock.txt")
        Assert.Empty(Run(Stock(txt)))
        ' No tblReport description keeps the file's title; an application other than Daldatec keeps its author.
        Assert.Equal({"Title" & vbTab & "Custom Stock", "Author" & vbTab & "Stock Desk", "Comments" & vbTab,
                      "Record selection formula" & vbTab & "{tblLog.LogType} = 'IN' AND {tblLog.DonorID} = 2 AND {tblLog.WarehouseID} = 1",
                      "Parameter Warehouse" & vbTab & "East"}, File.ReadAllLines(txt))
        ' The StringParameter becomes one tblReportDet row: slot PARAM1, type TEXT, its prompt as
        ' DisplayName, "?Warehouse" as FieldName and the default Main as ComboValue.
        Dim added As String = "2|PARAM1|TEXT|Warehouse name|?Warehouse|Main"
        Assert.Equal({added}, ReportDet())
        ' A second run must not add a second parameter row.
        Assert.Empty(Run(Stock(txt)))
        Assert.Equal({added}, ReportDet())
        ' A copy that no method can load is tried three times over, then the user is told.
        File.WriteAllText(Path.Combine(custom, "rptStock.rpt"), "not a report")
        Using dialogs As New Dialogs
            ' The ComTest is set up by hand rather than through Run, because Run loses its Dialogs
            ' messages when Execute_Report throws.
            Dim report As ComTest = Stock(txt)
            report.ConnectionString = db.ConnectionString
            report.ReportLocation = reports
            report.CustomReportLocation = custom
            Assert.ThrowsAny(Of Exception)(Sub() report.Execute_Report())
            Assert.Equal({"We are not able to open rptStock.rpt!"}, dialogs.Messages)
        End Using
    End Sub

    Private Shared Function Stock(ByVal destination As String) As ComTest
        Return New ComTest With {.Application = "Pantry", .UserID = "analyst", .ReportName = "rptStock.rpt", .OutputType = "Export", .OutputDestination = destination,
            .SelectSQL = "{tblLog.DonorID} = 2", .AutoSQL = "{tblLog.WarehouseID} = 1", .Parameters = "Warehouse=East"}
    End Function

    Private Function ReportDet() As String()
        ' In SQLite a NULL in any column makes the whole concatenation NULL, and CStr on that
        ' DBNull would throw.
        Return db.Table("SELECT ReportID || '|' || SortSelect || '|' || DataType || '|' || DisplayName || '|' || FieldName || '|' || ComboValue FROM tblReportDet").
            Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray()
    End Function

    <Fact>
    Public Sub ViewerExportsTheShownReportAsTheChosenType()
        SeedSales()
        Run(Sales("Preview"))
        ' The current directory is saved so the Finally block can restore it.
        Dim view As Form = OpenForm("frmViewReport"), here As String = Environment.CurrentDirectory
        ' Under Mono C:\Exported\ is the folder C:/Exported in the current one.
        Environment.CurrentDirectory = work
        Dim exported As String = Path.Combine(work, "C:", "Exported")
        Try
            For Each format As CrystalDecisions.Shared.ExportFormatType In {CrystalDecisions.Shared.ExportFormatType.PortableDocFormat,
                    CrystalDecisions.Shared.ExportFormatType.Excel, CrystalDecisions.Shared.ExportFormatType.HTML40}
                ' The type list holds ExportFormatType values, so selecting the enum value picks
                ' the format directly.
                Find(Of ComboBox)(view, "exportTypesList").SelectedItem = format
                Find(Of Button)(view, "exportByType").PerformClick()
                Assert.Equal("The action was successful.", Find(Of Label)(view, "message").Text)
            Next
            ' Each format goes to a fixed file name under the Exported folder.
            AssertShows(PdfText(Path.Combine(exported, "PortableDoc.pdf")))
            ' The Excel file is tab-separated text; turning each tab into ": " gives the "name:
            ' value" lines AssertShows looks for.
            AssertShows(File.ReadAllText(Path.Combine(exported, "Excel.xls")).Replace(vbTab, ": "))
            Dim html As String = File.ReadAllText(Path.Combine(exported, "Html40Folder", "html40.html"))
            ' Header and value cells become "name: value", the remaining tags are stripped, and
            ' entities are decoded, so "&gt;" returns to the ">" in "{tblOrderDet.Qty} > 0".
            AssertShows(Net.WebUtility.HtmlDecode(Text.RegularExpressions.Regex.Replace(html.Replace("</th><td>", ": "), "<[^>]+>", "")))
            ' The report lies below the type list, the button and the message, which stay in sight.
            For Each name As String In {"exportTypesList", "exportByType", "message"}
                Dim c As Control = Find(Of Control)(view, name)
                ' The child found at each control's centre must be that same control, which proves
                ' the report does not cover it.
                Assert.Same(c, view.GetChildAtPoint(New Point(c.Left + c.Width \ 2, c.Top + c.Height \ 2)))
            Next
        Finally
            ' Only this test deletes the work folder, after restoring the directory and closing
            ' the viewer.
            Environment.CurrentDirectory = here
            view.Close()
            Directory.Delete(work, True)
        End Try
    End Sub

    <Fact>
    Public Sub ConfirmationAfterTheRunTakesYesOrNo()
        SeedSales()
        For Each yes As Boolean In {True, False}
            Dim report As ComTest = Sales("Preview")
            report.ConfirmationMessage = "Did the report show the right month?"
            ' The result is preset to the opposite of the answer, so the later check proves the
            ' click set it.
            report.ConfirmationResult = Not yes
            Run(report)
            Dim confirm As Form = OpenForm("frmConfirm")
            ' The prompt's caption is expected to be the Application name, "Daldatec".
            Assert.Equal("Daldatec", confirm.Text)
            Assert.Equal(report.ConfirmationMessage, Find(Of Label)(confirm, "Label1").Text)
            ' Button1 answers Yes and Button2 answers No.
            Find(Of Button)(confirm, If(yes, "Button1", "Button2")).PerformClick()
            Assert.Equal(yes, report.ConfirmationResult)
            ' Only the prompt closes: the report stays on screen.
            Assert.True(Dialogs.WaitFor(Function() confirm.IsDisposed))
            ' Closing the viewer every loop keeps OpenForm's Single lookup from finding two
            ' viewers on the second pass.
            OpenForm("frmViewReport").Close()
        Next
    End Sub

    <Fact>
    Public Sub GetReportStuffRunsANamedReportOnTheCallersObjectElseOpensThePicker()
        SeedSales()
        ' The initial load opens the connection that the Report_Stuff objects below borrow.
        Dim host As New ComTest With {.ConnectionString = db.ConnectionString, .UserID = "analyst", .OutputType = "Initial Load"}
        host.Execute_Report()
        Dim pdf As String = Path.Combine(work, "sales.pdf")
        Dim info As New Report_Stuff With {.Application = "Daldatec", .UserID = "analyst", .ReportName = "rptSales.rpt", .OutputType = "Export", .OutputDestination = pdf,
            .ReportLocation = reports, .CustomReportLocation = custom, .ConnectionStringParsed = host.SQLConn.ConnectionString, .SQLConn = host.SQLConn,
            .SelectSQL = "{tblOrder.AgencyID} = 5", .FriendlySelectSQL = "Agency is Northside Pantry", .Parameters = "MinQty=3" & Chr(255) & "Region=North"}
        ' Get_Report_Stuff must return the same object it was given, after running the report it
        ' names.
        Assert.Same(info, host.Get_Report_Stuff(info))
        AssertShows(PdfText(pdf))
        ' With no destination, the file named in the output options.
        info.OutputDestination = ""
        ' In the output options, Chr(254) separates the option name from its value.
        info.OutputOptions = "DiskFileName" & Chr(254) & Path.Combine(work, "options.pdf")
        host.Get_Report_Stuff(info)
        AssertShows(PdfText(Path.Combine(work, "options.pdf")))
        ' With no ReportName, the call is expected to open frmReport for the user to pick a
        ' report.
        Dim picker As New Report_Stuff With {.Application = "Daldatec", .UserID = "analyst", .ReportGroup = "Finance", .SQLConn = host.SQLConn}
        Dim shown As Report_Stuff = Nothing
        Using dialogs As New Dialogs
            dialogs.OnForm("frmReport", Sub(f)
                                            ' Closing the form is what lets Get_Report_Stuff
                                            ' return.
                                            shown = CType(f, frmReport).Report_Info
                                            f.Close()
                                        End Sub)
            Assert.Same(picker, host.Get_Report_Stuff(picker))
        End Using
        Assert.Equal({"analyst", "Finance"}, {shown.UserID, shown.ReportGroup})
    End Sub

    <Fact>
    Public Sub DebugFileGetsALineForEachStepOfTheRunInANewUserFolder()
        SeedSales()
        Dim log As String = Path.Combine(UserFolder("newcomer"), "debug.log")
        ' The user's folder must not exist yet, so the run has to create it before writing the
        ' log.
        Assert.False(Directory.Exists(UserFolder("newcomer")))
        Dim report As ComTest = Sales("Export", Path.Combine(work, "sales.pdf"))
        report.UserID = "newcomer"
        report.DebugFile = log
        Assert.Empty(Run(report))
        Dim lines As String() = File.ReadAllLines(log), at As Integer = -1
        For Each stepLine As String In {"Invoked Report Interface", "We opened SQL Connection with", "About to load the report in Load_The_Report",
                                        "Testing for Custom Parameters", "About to process the report", "Setting up the report in Setup_Report",
                                        "Setting report parameters", "Exporting report"}
            ' Each search starts after the previous match, so the steps must appear in this order.
            ' The ": " prefix anchors each step right after the timestamp.
            at = Array.FindIndex(lines, at + 1, Function(l) l.Contains(": " & stepLine))
            Assert.True(at >= 0, stepLine)
        Next
        ' No line may contain the word password in any casing, such as one copied from a
        ' connection string.
        Assert.DoesNotContain("password", File.ReadAllText(log), StringComparison.OrdinalIgnoreCase)
        ' Every line must start with a two-digit, two-digit, four-digit date and a 12-hour time
        ' with AM or PM, followed by ": ".
        Assert.All(lines, Sub(l) Assert.Matches("^\d\d/\d\d/\d{4} \d\d:\d\d:\d\d [AP]M: ", l))
    End Sub

    Private Sub SeedSales()
        ' The food bank's name is expected to replace the file's author for a Daldatec run; the
        ' Pantry run in the custom-copy test keeps its file's author instead.
        db.Exec("INSERT INTO tblFoodBank (Name) VALUES ('Northside Food Bank')")
        db.Exec("INSERT INTO tblReport (ReportID, FileName, Description) VALUES (1, 'rptSales.rpt', 'Monthly Sales')")
        ' Each "Subreport=" line starts a subreport, so both parameters, tblOrderDet and the Qty
        ' formula belong to Lines, and tblLog with its formula belongs to Gifts. This is why
        ' AssertShows expects "Parameter Lines.MinQty".
        File.WriteAllLines(Path.Combine(reports, "rptSales.rpt"), {"Title=Sales", "Author=Report Designer", "Formula={tblOrder.PickedUp} = 1", "Table=tblOrder",
            "Subreport=Lines", "Parameter=MinQty|NumberParameter|Smallest quantity|1", "Parameter=Region|StringParameter|Region|South", "Table=tblOrderDet",
            "Formula={tblOrderDet.Qty} > 0", "Subreport=Gifts", "Table=tblLog", "Formula={tblLog.LogType} = 'IN'"})
    End Sub

    Private Shared Function Sales(ByVal outputType As String, Optional ByVal destination As String = "", Optional ByVal copies As Integer = 0) As ComTest
        ' Copies defaults to 0 unless a print run passes a count.
        Return New ComTest With {.Application = "Daldatec", .UserID = "analyst", .ReportName = "rptSales.rpt", .OutputType = outputType, .OutputDestination = destination,
            .Copies = copies, .SelectSQL = "{tblOrder.AgencyID} = 5", .FriendlySelectSQL = "Agency is Northside Pantry", .Parameters = "MinQty=3" & Chr(255) & "Region=North"}
    End Function

    ''' <summary>What the run set on rptSales.rpt: title from tblReport, author from tblFoodBank, comments, formula, parameters; the subreports as they were.</summary>
    Private Shared Sub AssertShows(ByVal rendering As String)
        ' Splitting on form feeds as well as line breaks handles page breaks in pdftotext output.
        ' Trimming removes the padding added by -layout.
        Dim lines As IEnumerable(Of String) = rendering.Split({vbCr, vbLf, vbFormFeed}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Trim())
        For Each line As String In {"Title: Monthly Sales", "Author: Northside Food Bank", "Comments: Agency is Northside Pantry",
                                    "Record selection formula: {tblOrder.PickedUp} = 1 AND {tblOrder.AgencyID} = 5", "Parameter Lines.MinQty: 3", "Parameter Lines.Region: North",
                                    "Subreport Lines record selection formula: {tblOrderDet.Qty} > 0", "Subreport Lines table: tblOrderDet",
                                    "Subreport Gifts record selection formula: {tblLog.LogType} = 'IN'", "Subreport Gifts table: tblLog"}
            Assert.Contains(line, lines)
        Next
    End Sub

    Private Shared Function PdfText(ByVal file As String) As String
        ' The "-" argument sends the text to standard output, and redirecting it requires
        ' UseShellExecute to be False. ReadToEnd returns once the process closes its output.
        Using p As Process = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & file & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

    Private Shared Function OpenForm(ByVal typeName As String) As Form
        ' Single throws if the form is missing or open more than once.
        Return Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType().Name = typeName)
    End Function

    Private Shared Function AddDocument() As ComTest
        Return New ComTest With {.UserID = "clerk", .OutputType = "Add Web Document", .WebDocumentType = "Contract", .EntityType = "Agency", .EntityID = "5", .EntityRef = "A005"}
    End Function

    Private Function Run(ByVal report As ComTest, Optional ByVal onForm As String = Nothing, Optional ByVal action As Action(Of Form) = Nothing) As List(Of String)
        ' Run always overwrites the connection and folders, whatever the caller set on the
        ' ComTest.
        report.ConnectionString = db.ConnectionString
        report.ReportLocation = reports
        report.CustomReportLocation = custom
        Using dialogs As New Dialogs
            If onForm IsNot Nothing Then dialogs.OnForm(onForm, action)
            report.Execute_Report()
            ' The messages are returned only when Execute_Report completes; an exception passes
            ' straight through.
            Return dialogs.Messages
        End Using
    End Function

    Private Shared Function UserFolder(ByVal userId As String) As String
        ' An empty userId gives the shared parent folder.
        Return Path.Combine(Environ("APPDATA"), "FoodBank", "clsReportInterface", userId)
    End Function
End Class
