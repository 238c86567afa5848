Imports System.Linq
Imports Xunit
Imports clsReportInterface

''' <summary>Part 001's archive exports, AR statements and Daldatec work files, each run from ComTest.</summary>
Public Class ReportArchiveTests
    Private ReadOnly db As New TestDb
    Private ReadOnly reports As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "reports-" & Guid.NewGuid().ToString("N"))).FullName
    Private ReadOnly user As String = "u" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly userFolder As String = IO.Path.Combine(Environment.GetEnvironmentVariable("APPDATA"), "FoodBank", "clsReportInterface", user)

    Private Sub AddReport(ByVal fileName As String, ByVal description As String, ByVal ParamArray lines() As String)
        IO.File.WriteAllLines(IO.Path.Combine(reports, fileName), {"Title=" & fileName}.Concat(lines))
        db.Exec("INSERT INTO tblReport (FileName, Description, ReportGroup) VALUES (?, ?, 'AR')", fileName, description)
    End Sub

    Private Function NewReport(ByVal fileName As String, ByVal outputType As String) As ComTest
        Return New ComTest With {.ConnectionString = db.ConnectionString, .UserID = user, .ReportLocation = reports,
            .ReportName = fileName, .OutputType = outputType, .ReportGroup = "AR"}
    End Function

    ' Agencies 1-3 get statements (balances 500, 0, -20); 4 does not ask for them, 5 has no picked-up order.
    Private Sub AddStatementAgencies()
        AddReport("rptARStatements.rpt", "AR Statements", "Parameter=EndMth|StringParameter|Month")
        AddReport("rptARStatementsByTransaction.rpt", "AR Statements by Transaction", "Table=tblAgency",
                  "Parameter=Beg Date|DateParameter|Beginning", "Parameter=End Date|DateParameter|Ending",
                  "Parameter=Exclude Credit Balance Statements|BooleanParameter|No credits",
                  "Parameter=Exclude Zero Balance Statements|BooleanParameter|No zeros")
        db.Exec("INSERT INTO tblFoodBank (Name, ARStatementsFile) VALUES ('Food Bank', 'rptARStatementsByTransaction.rpt')")
        db.Exec("INSERT INTO tblAgency VALUES (1, 'A1', 'One', 500, 1, 0), (2, 'A2', 'Two', 0, 1, 0), (3, 'A3', 'Three', -20, 1, 0), " &
                "(4, 'A4', 'Four', 90, 0, 0), (5, 'A5', 'Five', 70, 1, 0)")
        db.Exec("INSERT INTO tblOrder (OrderID, OrderRef, AgencyID, PickedUp) VALUES (1, 'O1', 1, 1), (2, 'O2', 2, 1), (3, 'O3', 3, 1), " &
                "(4, 'O4', 4, 1), (5, 'O5', 5, 0)")
    End Sub

    ' Runs the statements export as the host does: fills the named Setup tab values and presses Export (after
    ' the Dialogs tick, so that its timer can answer the confirm).
    Private Function ExportStatements(ByVal dialogs As Dialogs, ByVal ParamArray checked() As String) As DataTable
        dialogs.Answer = Function(text) DialogResult.Yes
        dialogs.OnForm("frmReport", Sub(f)
                                        For i As Integer = 1 To 20
                                            For Each c As Control In f.Controls.Find("PARAM" & i & "Value", True)
                                                If c.Tag = "Beg Date" Then CType(c, DateTimePicker).Value = #1/1/2024#
                                                If c.Tag = "End Date" Then CType(c, DateTimePicker).Value = #1/31/2024#
                                                If checked.Contains(c.Tag) Then CType(c, CheckBox).Checked = True
                                            Next
                                        Next
                                        f.BeginInvoke(New Action(AddressOf CType(f.Controls.Find("cmdOK", True)(0), Button).PerformClick))
                                    End Sub)
        Dim report As ComTest = NewReport("rptARStatements.rpt", "Export")
        report.OutputDestination = IO.Path.Combine(reports, "statements.pdf")
        report.Execute_Report()
        Return db.Table("SELECT * FROM tblWebDocument ORDER BY EntityID")
    End Function

    Private Function PdfText(ByVal data As Byte()) As String
        Return Text.Encoding.GetEncoding(28591).GetString(data)
    End Function

    <Fact>
    Public Sub InvoiceExportArchivesOnePdfPerSelectedOrder()
        AddReport("rptAgencyInvoice.rpt", "Agency Invoice", "Table=tblOrder")
        db.Exec("INSERT INTO tblOrder (OrderID, OrderRef, AgencyID, PickedUp) VALUES (10, 'O10', 1, 1), (11, 'O11', 2, 1), (12, 'O12', 1, 1)")
        Dim destination As String = IO.Path.Combine(reports, "invoice.pdf")
        Using dialogs As New Dialogs
            Dim report As ComTest = NewReport("rptAgencyInvoice.rpt", "Export")
            report.OutputDestination = destination
            report.SelectSQL = "{tblOrder.OrderID} = 10 OR {tblOrder.OrderID} = 11"
            report.Execute_Report()
            Assert.Empty(dialogs.Messages)
        End Using
        Assert.Contains("Agency Invoice", PdfText(IO.File.ReadAllBytes(destination)))
        Dim docs As DataTable = db.Table("SELECT * FROM tblWebDocument ORDER BY EntityRef")
        Assert.Equal({"O10", "O11"}, docs.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("EntityRef"))))
        Assert.Equal({1L, 2L}, docs.Rows.Cast(Of DataRow).Select(Function(r) CLng(r("EntityID"))))
        For Each doc As DataRow In docs.Rows
            Assert.Equal({"Invoice", "Agency", doc("EntityRef") & ".PDF", "PDF", "Adobe Acrobat", user},
                         {doc("WebDocumentType"), doc("EntityType"), doc("FileName"), doc("FileExtension"), doc("FileType"), doc("UserName")})
            Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(userFolder, doc("FileName"))), CType(doc("BinaryData"), Byte()))
            Assert.Contains("tblOrder.OrderID} = 10 OR", PdfText(CType(doc("BinaryData"), Byte())))
        Next
    End Sub

    <Fact>
    Public Sub DonorReceiptExportArchivesOnePdfPerSelectedLog()
        AddReport("rptDonorReceipt.rpt", "Donor Receipt", "Table=tblLog")
        db.Exec("INSERT INTO tblLog (LogID, LogRef, DonorID, LogType) VALUES (100, 'L100', 7, 'Receipt'), (101, 'L101', 8, 'Receipt')")
        Using dialogs As New Dialogs
            Dim report As ComTest = NewReport("rptDonorReceipt.rpt", "Export")
            report.OutputDestination = IO.Path.Combine(reports, "receipt.pdf")
            report.SelectSQL = "{tblLog.LogID} = 101"
            report.Execute_Report()
            Assert.Empty(dialogs.Messages)
        End Using
        Dim doc As DataRow = db.Table("SELECT * FROM tblWebDocument").Rows.Cast(Of DataRow).Single()
        Assert.Equal({"Receipt", "L101", "8", "Donor", "L101.PDF"},
                     {doc("WebDocumentType"), doc("EntityRef"), CStr(doc("EntityID")), doc("EntityType"), doc("FileName")})
        Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(userFolder, "L101.PDF")), CType(doc("BinaryData"), Byte()))
    End Sub

    <Fact>
    Public Sub StatementsExportFilesOneStatementPerAgency()
        AddStatementAgencies()
        Using dialogs As New Dialogs
            Dim docs As DataTable = ExportStatements(dialogs)
            Assert.Equal({"Are you sure you want to export statements for 3 agencies?"}, dialogs.Messages)
            Assert.Equal({1L, 2L, 3L}, docs.Rows.Cast(Of DataRow).Select(Function(r) CLng(r("EntityID"))))
            For Each doc As DataRow In docs.Rows
                Assert.Equal({"Statement", "Statement  for 01-01-2024 to 01-31-2024", "Agency", "Statement  for 01-01-2024 to 01-31-2024.PDF"},
                             {doc("WebDocumentType"), doc("EntityRef"), doc("EntityType"), doc("FileName")})
                Dim pdf As String = PdfText(CType(doc("BinaryData"), Byte()))
                Assert.Contains("{tblAgency.AgencyRef}='A" & doc("EntityID") & "'", pdf)
                Assert.Contains("Parameter End Date: 01/31/2024", pdf)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub StatementsLeaveOutCreditAndZeroBalancesWhenAsked()
        AddStatementAgencies()
        Using dialogs As New Dialogs
            Dim docs As DataTable = ExportStatements(dialogs, "Exclude Credit Balance Statements", "Exclude Zero Balance Statements")
            Assert.Equal({"Are you sure you want to export statements for 1 agencies?"}, dialogs.Messages)
            Assert.Equal(1L, CLng(docs.Rows.Cast(Of DataRow).Single()("EntityID")))
        End Using
    End Sub

    <Fact>
    Public Sub EachArchivedReportFilesItsDocumentType()
        db.Exec("INSERT INTO tblOrder (OrderID, OrderRef, AgencyID, PickedUp) VALUES (10, 'O10', 1, 1)")
        db.Exec("INSERT INTO tblLog (LogID, LogRef, DonorID, LogType) VALUES (100, 'L100', 7, 'Receipt')")
        Dim runs As String()() = {New String() {"rptCreditMemo.rpt", "{tblOrder.OrderID} = 10"}, New String() {"rptOrderHardCopy.rpt", "{tblOrder.OrderID} = 10"},
                                  New String() {"rptPOForm.rpt", "{tblLog.LogID} = 100"}, New String() {"rptPreReceipt.rpt", "{tblLog.LogID} = 100"}}
        Using dialogs As New Dialogs
            For Each run As String() In runs
                AddReport(run(0), run(0))
                Dim report As ComTest = NewReport(run(0), "Export")
                report.OutputDestination = IO.Path.Combine(reports, "out.pdf")
                report.SelectSQL = run(1)
                report.Execute_Report()
            Next
            Assert.Empty(dialogs.Messages)
        End Using
        Assert.Equal({"Credit Memo/Agency", "Order Hard Copy/Agency", "PO/Donor", "PreReceipt/Donor"},
                     db.Table("SELECT WebDocumentType || '/' || EntityType FROM tblWebDocument ORDER BY 1").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
    End Sub
End Class
