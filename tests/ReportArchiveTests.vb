' Tests drive ComTest's Export and "Print No Dialog" runs against a throwaway TestDb and a temp
' folder of line-based report files. They then check what lands in tblWebDocument, in the per-user
' folder under APPDATA, in the print folder named by CRYSTAL_PRINT_DIR and in the
' tblInventoryReports work file. AddReport registers each report twice, as a file and as a
' tblReport row, and AddStatementAgencies and AddInventory seed the rows the runs read. NewReport
' builds a ComTest wired to the shared database, user and folder, while ExportStatements and
' RunDaldatec script the dialogs a run opens through a Dialogs object. Every instance gets its own
' random folder and user name, so archived files, printouts and work rows never mix between tests.
Imports System.Linq
Imports Xunit
Imports clsReportInterface

''' <summary>Part 001's archive exports, AR statements and Daldatec work files, each run from ComTest.</summary>
Public Class ReportArchiveTests
    ''' <summary>
    ''' xUnit builds a new class instance for every Fact, so each test gets a fresh TestDb and
    ''' starts with empty tables.
    ''' </summary>
    Private ReadOnly db As New TestDb
    ''' <summary>
    ''' The GUID in "N" format is 32 hex digits with no dashes, which keeps the folder name unique
    ''' per instance; CreateDirectory returns a DirectoryInfo whose FullName is the absolute path
    ''' the runs are given.
    ''' </summary>
    Private ReadOnly reports As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "reports-" & Guid.NewGuid().ToString("N"))).FullName
    ''' <summary>
    ''' The user name is "u" plus eight hex digits, for example "u3f2a9c1b". It is used as the
    ''' UserID, as the printer name in RunDaldatec, as the printout file prefix and as the WorkRows
    ''' filter.
    ''' </summary>
    Private ReadOnly user As String = "u" & Guid.NewGuid().ToString("N").Substring(0, 8)
    ''' <summary>
    ''' This is where the tests expect ComTest to drop its per-user copy of each archived PDF; the
    ''' invoice and receipt tests compare its bytes with the stored BinaryData.
    ''' </summary>
    Private ReadOnly userFolder As String = IO.Path.Combine(Environment.GetEnvironmentVariable("APPDATA"), "FoodBank", "clsReportInterface", user)
    ''' <summary>
    ''' This is the text Dialogs records each time the work-file notice appears; counting it shows
    ''' whether answering No hid the notice for that report.
    ''' </summary>
    Private Const Notice As String = "Any activity while the report is generating can invalidate the report." & vbCrLf &
        "Continuing showing this notice for this report?"

    Private Sub AddReport(ByVal fileName As String, ByVal description As String, ByVal ParamArray lines() As String)
        IO.File.WriteAllLines(IO.Path.Combine(reports, fileName), {"Title=" & fileName}.Concat(lines))
        db.Exec("INSERT INTO tblReport (FileName, Description, ReportGroup) VALUES (?, ?, 'AR')", fileName, description)
    End Sub

    ''' <summary>
    ''' Sets only the properties every run shares. ReportGroup "AR" matches the rows AddReport
    ''' inserts; callers add OutputDestination, SelectSQL, Parameters or Application themselves.
    ''' </summary>
    Private Function NewReport(ByVal fileName As String, ByVal outputType As String) As ComTest
        Return New ComTest With {.ConnectionString = db.ConnectionString, .UserID = user, .ReportLocation = reports,
            .ReportName = fileName, .OutputType = outputType, .ReportGroup = "AR"}
    End Function

    ' Agencies 1-3 get statements (balances 500, 0, -20); 4 does not ask for them, 5 has no picked-up order.
    Private Sub AddStatementAgencies()
        ' The tests run rptARStatements.rpt, but its PDFs are expected to carry the By Transaction
        ' report's parameters and agency filter. This means the food bank's ARStatementsFile below
        ' decides which file is actually exported.
        AddReport("rptARStatements.rpt", "AR Statements", "Parameter=EndMth|StringParameter|Month")
        AddReport("rptARStatementsByTransaction.rpt", "AR Statements by Transaction", "Table=tblAgency",
                  "Parameter=Beg Date|DateParameter|Beginning", "Parameter=End Date|DateParameter|Ending",
                  "Parameter=Exclude Credit Balance Statements|BooleanParameter|No credits",
                  "Parameter=Exclude Zero Balance Statements|BooleanParameter|No zeros")
        db.Exec("INSERT INTO tblFoodBank (Name, ARStatementsFile) VALUES ('Food Bank', 'rptARStatementsByTransaction.rpt')")
        ' The fourth value of each agency row is the balance the exclusion checkboxes test
        ' against: 500, 0 and -20 for agencies 1 to 3.
        db.Exec("INSERT INTO tblAgency VALUES (1, 'A1', 'One', 500, 1, 0), (2, 'A2', 'Two', 0, 1, 0), (3, 'A3', 'Three', -20, 1, 0), " &
                "(4, 'A4', 'Four', 90, 0, 0), (5, 'A5', 'Five', 70, 1, 0)")
        ' Agencies 1 to 4 each have one picked-up order. Agency 4 is dropped by its own flag,
        ' which leaves the 3 agencies named in the confirmation prompt.
        db.Exec("INSERT INTO tblOrder (OrderID, OrderRef, AgencyID, PickedUp) VALUES (1, 'O1', 1, 1), (2, 'O2', 2, 1), (3, 'O3', 3, 1), " &
                "(4, 'O4', 4, 1), (5, 'O5', 5, 0)")
    End Sub

    ' Runs the statements export as the host does: fills the named Setup tab values and presses Export.
    Private Function ExportStatements(ByVal dialogs As Dialogs, ByVal ParamArray checked() As String) As DataTable
        ' Every message box is answered Yes, including "Are you sure you want to export statements
        ' for N agencies?", so the export goes ahead while the text is still recorded in
        ' dialogs.Messages.
        dialogs.Answer = Function(text) DialogResult.Yes
        ' The callback runs when the setup form opens. Parameter inputs are named PARAM1Value to
        ' PARAM20Value and carry the parameter name in Tag, and Find with True also searches
        ' nested containers.
        dialogs.OnForm("frmReport", Sub(f)
                                        ' Only slots 1 to 20 are looked at; the statements report
                                        ' uses four of them.
                                        For i As Integer = 1 To 20
                                            For Each c As Control In f.Controls.Find("PARAM" & i & "Value", True)
                                                ' The January 2024 dates become the EntityRef
                                                ' "Statement  for 01-01-2024 to 01-31-2024", which
                                                ' has two spaces, in the statements test.
                                                If c.Tag = "Beg Date" Then CType(c, DateTimePicker).Value = #1/1/2024#
                                                If c.Tag = "End Date" Then CType(c, DateTimePicker).Value = #1/31/2024#
                                                ' Only checkboxes whose Tag is named by the caller
                                                ' are ticked; all others keep their default state.
                                                If checked.Contains(c.Tag) Then CType(c, CheckBox).Checked = True
                                            Next
                                        Next
                                        ' Pressing OK starts the export. Indexing (0) throws if
                                        ' the form has no cmdOK button.
                                        CType(f.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                                    End Sub)
        Dim report As ComTest = NewReport("rptARStatements.rpt", "Export")
        report.OutputDestination = IO.Path.Combine(reports, "statements.pdf")
        report.Execute_Report()
        ' Ordering by EntityID lets the tests compare the archived agency IDs as a plain sequence.
        Return db.Table("SELECT * FROM tblWebDocument ORDER BY EntityID")
    End Function

    ' Product 500 in warehouse 1: log 100 received before January 2024, 101 inside, 102 after; orders 12, 10
    ' and 11 picked up before, inside and after it; one damage adjustment of -1 inside; 25 units left unpicked.
    Private Sub AddInventory()
        db.Exec("INSERT INTO tblProductCat VALUES (1, 0)")
        db.Exec("INSERT INTO tblLog VALUES (100, 'L100', 1, 1, 'Receipt'), (101, 'L101', 1, 1, 'Receipt'), (102, 'L102', 1, 1, 'Receipt')")
        ' The fifth value of each row is the quantity received: 10 in L100, 20 in L101 and 5 in
        ' L102. These show up as PriorReceiptQty 10 and PeriodReceiptQty 20 in the movement work
        ' file.
        db.Exec("INSERT INTO tblLogDet VALUES (100, 500, 1, '2023-12-01 08:00:00', 10, 10, 120, 12, 3, 0), " &
                "(101, 500, 1, '2024-01-10 08:00:00', 20, 20, 240, 12, 3, 0), (102, 500, 1, '2024-02-05 08:00:00', 5, 5, 60, 12, 3, 0)")
        ' This is the single -1 adjustment on L101, dated 12 January. It becomes PeriodAdjustQty
        ' -1 and "4) Total Negative Adjustments" -1.
        db.Exec("INSERT INTO tblLogAdjust VALUES (1, 101, 1, 500, 1, '2024-01-12 00:00:00', -1, -12, 'DMG')")
        db.Exec("INSERT INTO tblOrder (OrderID, OrderRef, AgencyID, WarehouseID, PickedUp, PickupDate, ConfirmedDate) VALUES " &
                "(10, 'O10', 1, 1, 1, '2024-01-15 10:00:00', '2024-01-15 10:00:00'), (11, 'O11', 1, 1, 1, '2024-02-01 09:00:00', '2024-02-01 09:00:00'), " &
                "(12, 'O12', 1, 1, 1, '2023-12-20 09:00:00', '2023-12-20 09:00:00')")
        db.Exec("INSERT INTO tblOrderDet VALUES (1000, 10, 500), (1001, 11, 500), (1002, 12, 500)")
        ' The three rows with order detail 0 and a NULL date hold the stock still on hand: 3 + 17
        ' + 5 = 25. The other rows tie picks to orders: 3 from L100 for O10 (inside the period), 4
        ' from L100 for O12 (before it) and 2 from L101 for O11 (after it).
        db.Exec("INSERT INTO tblLogDetDet VALUES (100, 500, 1, 0, 3, 12, NULL), (101, 500, 1, 0, 17, 12, NULL), (102, 500, 1, 0, 5, 12, NULL), " &
                "(100, 500, 1, 1000, 3, 12, '2024-01-15 10:00:00'), (101, 500, 1, 1001, 2, 12, '2024-02-01 09:00:00'), (100, 500, 1, 1002, 4, 12, '2023-12-20 09:00:00')")
    End Sub

    ' Runs a Daldatec report for January 2024 to the printer named after the user, answering No to the
    ' work-file notice; returns the printout.
    Private Function RunDaldatec(ByVal dialogs As Dialogs, ByVal fileName As String, Optional ByVal extra As String = "") As String
        ' The report is registered only on its first use, so calling this twice for one file does
        ' not insert a second tblReport row.
        If db.Table("SELECT 1 FROM tblReport WHERE FileName = ?", fileName).Rows.Count = 0 Then AddReport(fileName, fileName, "Table=tblInventoryReports")
        ' Answering No to the notice is what keeps it hidden on later runs of the same report; the
        ' tests expect Notice once per report.
        dialogs.Answer = Function(text) DialogResult.No
        Dim report As ComTest = NewReport(fileName, "Print No Dialog")
        report.Application = "Daldatec"
        ' The printer name is the user, so the printout appears as "<user>-<n>.txt" in the print
        ' folder.
        report.OutputDestination = user
        report.Copies = 1
        ' Parameters are "name=value" pairs joined by Chr(255). Any extra must therefore begin
        ' with Chr(255), as in the "PickupDate=True" call.
        report.Parameters = "Beg Date=01/01/2024" & Chr(255) & "End Date=01/31/2024" & extra
        Dim printed As String = IO.Directory.CreateDirectory(Environment.GetEnvironmentVariable("CRYSTAL_PRINT_DIR")).FullName
        ' The next printout name is predicted before the run by counting this user's printouts and
        ' adding one. For example, with two earlier files it expects "<user>-3.txt".
        printed = IO.Path.Combine(printed, user & "-" & (IO.Directory.GetFiles(printed, user & "-*.txt").Length + 1) & ".txt")
        report.Execute_Report()
        ' If the run throws, execution never reaches this read; if the run prints nothing,
        ' ReadAllText throws.
        Return IO.File.ReadAllText(printed)
    End Function

    ' This user's work-file rows of the report, as "a|b|…" texts in ordinal order.
    Private Function WorkRows(ByVal columns As String, ByVal fileName As String) As String()
        ' The column list is pasted into the SQL text, so only the test's own literals are passed.
        ' String.Join turns DBNull into an empty string, so "1) Beginning Balance||375|" has a
        ' NULL OrderID and a NULL CurrentDV. In ordinal order "*" sorts before digits, which puts
        ' the "**" rows first.
        Return db.Table("SELECT " & columns & " FROM tblInventoryReports WHERE UserName = ? AND RecordDescription = ?", user, fileName).
            Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).OrderBy(Function(t) t, StringComparer.Ordinal).ToArray()
    End Function

    Private Function PdfText(ByVal data As Byte()) As String
        ' Code page 28591 maps every byte to one character, so the PDF's uncompressed text can be
        ' searched as a string.
        Return Text.Encoding.GetEncoding(28591).GetString(data)
    End Function

    <Fact>
    Public Sub InvoiceExportArchivesOnePdfPerSelectedOrder()
        AddReport("rptAgencyInvoice.rpt", "Agency Invoice", "Table=tblOrder")
        ' O12 is outside the "<= 11" selection, which leaves two invoices, for O10 (agency 1) and
        ' O11 (agency 2).
        db.Exec("INSERT INTO tblOrder (OrderID, OrderRef, AgencyID, PickedUp) VALUES (10, 'O10', 1, 1), (11, 'O11', 2, 1), (12, 'O12', 1, 1)")
        Dim destination As String = IO.Path.Combine(reports, "invoice.pdf")
        Using dialogs As New Dialogs
            Dim report As ComTest = NewReport("rptAgencyInvoice.rpt", "Export")
            report.OutputDestination = destination
            report.SelectSQL = "{tblOrder.OrderID} <= 11"
            report.Execute_Report()
            ' An export of selected orders is expected to show no message boxes at all.
            Assert.Empty(dialogs.Messages)
        End Using
        Assert.Contains("Agency Invoice", PdfText(IO.File.ReadAllBytes(destination)))
        Dim docs As DataTable = db.Table("SELECT * FROM tblWebDocument ORDER BY EntityRef")
        Assert.Equal({"O10", "O11"}, docs.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("EntityRef"))))
        ' EntityID is the order's AgencyID, not the OrderID.
        Assert.Equal({1L, 2L}, docs.Rows.Cast(Of DataRow).Select(Function(r) CLng(r("EntityID"))))
        For Each doc As DataRow In docs.Rows
            Assert.Equal({"Invoice", "Agency", doc("EntityRef") & ".PDF", "PDF", "Adobe Acrobat", user},
                         {doc("WebDocumentType"), doc("EntityType"), doc("FileName"), doc("FileExtension"), doc("FileType"), doc("UserName")})
            ' The stored BinaryData must match byte for byte the file left in the user's folder
            ' under the same FileName.
            Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(userFolder, doc("FileName"))), CType(doc("BinaryData"), Byte()))
            ' Each archived PDF is narrowed to its own order.
            Assert.Contains("\({tblOrder.OrderID} <= 11\) AND {tblOrder.OrderID} = " & CStr(doc("EntityRef")).Substring(1) & ")", PdfText(CType(doc("BinaryData"), Byte())))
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
        ' Single fails unless exactly one receipt was archived. L100 is outside the selection, and
        ' EntityID is the log's DonorID 8.
        Dim doc As DataRow = db.Table("SELECT * FROM tblWebDocument").Rows.Cast(Of DataRow).Single()
        Assert.Equal({"Receipt", "L101", "8", "Donor", "L101.PDF"},
                     {doc("WebDocumentType"), doc("EntityRef"), CStr(doc("EntityID")), doc("EntityType"), doc("FileName")})
        Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(userFolder, "L101.PDF")), CType(doc("BinaryData"), Byte()))
        ' In raw PDF text the parentheses wrapped around the original formula are escaped with a
        ' backslash, and the final ")" closes the PDF string literal.
        Assert.Contains("\({tblLog.LogID} = 101\) AND {tblLog.LogID} = 101)", PdfText(CType(doc("BinaryData"), Byte())))
    End Sub

    <Fact>
    Public Sub StatementsExportFilesOneStatementPerAgency()
        AddStatementAgencies()
        Using dialogs As New Dialogs
            Dim docs As DataTable = ExportStatements(dialogs)
            ' Agency 4 is dropped by its flag and agency 5 by its unpicked order, so the prompt
            ' counts 3.
            Assert.Equal({"Are you sure you want to export statements for 3 agencies?"}, dialogs.Messages)
            Assert.Equal({1L, 2L, 3L}, docs.Rows.Cast(Of DataRow).Select(Function(r) CLng(r("EntityID"))))
            For Each doc As DataRow In docs.Rows
                Assert.Equal({"Statement", "Statement  for 01-01-2024 to 01-31-2024", "Agency", "Statement  for 01-01-2024 to 01-31-2024.PDF"},
                             {doc("WebDocumentType"), doc("EntityRef"), doc("EntityType"), doc("FileName")})
                Dim pdf As String = PdfText(CType(doc("BinaryData"), Byte()))
                ' Each statement PDF is narrowed to one agency by its AgencyRef, which here is "A"
                ' followed by the ID.
                Assert.Contains("{tblAgency.AgencyRef}='A" & doc("EntityID") & "'", pdf)
                Assert.Contains("Parameter End Date: 01/31/2024", pdf)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub StatementsLeaveOutCreditAndZeroBalancesWhenAsked()
        AddStatementAgencies()
        Using dialogs As New Dialogs
            ' With both boxes ticked, agency 2 (balance 0) and agency 3 (balance -20) drop out,
            ' leaving agency 1 with 500.
            Dim docs As DataTable = ExportStatements(dialogs, "Exclude Credit Balance Statements", "Exclude Zero Balance Statements")
            Assert.Equal({"Are you sure you want to export statements for 1 agencies?"}, dialogs.Messages)
            Assert.Equal(1L, CLng(docs.Rows.Cast(Of DataRow).Single()("EntityID")))
        End Using
    End Sub

    <Fact>
    Public Sub EachArchivedReportFilesItsDocumentType()
        db.Exec("INSERT INTO tblOrder (OrderID, OrderRef, AgencyID, PickedUp) VALUES (10, 'O10', 1, 1)")
        db.Exec("INSERT INTO tblLog (LogID, LogRef, DonorID, LogType) VALUES (100, 'L100', 7, 'Receipt')")
        ' Each pair is a report file and a selection. The order-based reports are expected to file
        ' under Agency and the log-based ones under Donor.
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
        ' ORDER BY 1 sorts by the concatenated "type/entity" text, which is built with SQLite's ||
        ' operator.
        Assert.Equal({"Credit Memo/Agency", "Order Hard Copy/Agency", "PO/Donor", "PreReceipt/Donor"},
                     db.Table("SELECT WebDocumentType || '/' || EntityType FROM tblWebDocument ORDER BY 1").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
    End Sub

    <Fact>
    Public Sub ArWorkFileSplitsOrdersAroundThePeriodAndTheNoticeStaysHiddenAfterNo()
        Const file As String = "rptARStatementsByTransaction.rpt"
        db.Exec("INSERT INTO tblAgency VALUES (1, 'A1', 'One', 500, 1, 0)")
        ' O10's trailing amounts 40, 100 and 5 surface as its Service Fees, Product Costs and Misc
        ' Charges. O12 was picked up in December but confirmed on 3 January, so it counts in the
        ' period. O13 falls wholly before the period and O11 wholly after it.
        db.Exec("INSERT INTO tblOrder VALUES (10, 'O10', 1, 1, 1, '2024-01-15 10:00:00', '2024-01-15 10:00:00', 40, 100, 5), " &
                "(11, 'O11', 1, 1, 1, '2024-02-01 09:00:00', '2024-02-01 09:00:00', 80, 0, 0), " &
                "(12, 'O12', 1, 1, 1, '2023-12-20 09:00:00', '2024-01-03 12:00:00', 10, 0, 0), " &
                "(13, 'O13', 1, 1, 1, '2023-12-10 09:00:00', '2023-12-10 09:00:00', 7, 0, 0)")
        db.Exec("INSERT INTO tblOrderDetGrant VALUES (10, 5, 'Service Fee', 20)")
        db.Exec("INSERT INTO tblOrderPayments VALUES (10, '2024-01-20 00:00:00', 'CK1', 60), (11, '2024-02-02 00:00:00', 'CK2', 30)")
        ' The balances in the expected rows work out as follows. Ending = current 500 − O11's 80 +
        ' CK2's 30 = 450. The period adds 40 + 100 + 5 − 20 − 60 + 10 = 75, so Beginning = 450 −
        ' 75 = 375.
        Dim expected As String() = {"**EndingBalance|||500", "**Orders|11|0|0", "**Orders|11|0|0", "**Orders|11|0|80", "**Payments|11|0|-30",
            "1) Beginning Balance||375|", "2) Grants for Fees|10|-20|0", "2) Misc Charges|10|5|0", "2) Misc Charges|12|0|0", "2) Payments|10|-60|0",
            "2) Product Costs|10|100|0", "2) Product Costs|12|0|0", "2) Service Fees|10|40|0", "2) Service Fees|12|10|0", "3) Ending Balance||450|"}
        Using dialogs As New Dialogs
            ' The printout filters the work file to this user's rows only.
            Assert.Contains("Record selection formula: {tblInventoryReports.UserName} = '" & user & "'", RunDaldatec(dialogs, file))
            Assert.Equal(expected, WorkRows("RecordType, OrderID, PeriodReceiptDV, CurrentDV", file))
            ' A second run must leave the same rows, meaning the earlier run's rows are replaced
            ' rather than added to, and the notice must not reappear after the first No.
            RunDaldatec(dialogs, file)
            Assert.Equal(expected, WorkRows("RecordType, OrderID, PeriodReceiptDV, CurrentDV", file))
            Assert.Equal({Notice}, dialogs.Messages)
            ' A step that fails is shown and ends the run: nothing is printed.
            db.Exec("DROP TABLE tblOrderPayments")
            ' The printouts are counted before the failing run so the count can be compared after
            ' it.
            Dim printed As Integer = IO.Directory.GetFiles(Environment.GetEnvironmentVariable("CRYSTAL_PRINT_DIR"), user & "-*.txt").Length
            Assert.ThrowsAny(Of Exception)(Sub() RunDaldatec(dialogs, file))
            ' The failing step's database error text is expected to be the last message shown.
            Assert.Contains("no such table: tblOrderPayments", dialogs.Messages.Last())
            Assert.Equal(printed, IO.Directory.GetFiles(Environment.GetEnvironmentVariable("CRYSTAL_PRINT_DIR"), user & "-*.txt").Length)
        End Using
    End Sub

    <Fact>
    Public Sub InventoryRecapWorkFileBalancesAroundThePeriod()
        Const file As String = "rptInventoryTransactionRecap.rpt"
        AddInventory()
        ' Not this report's: another user's and another report's work rows, and a change after the period to
        ' an order confirmed in it that was not made after confirmation.
        db.Exec("INSERT INTO tblInventoryReports (UserName, RecordDescription, RecordType, WarehouseID, ProductID) VALUES " &
                "('other', ?, '6) Total Ending Balance', 2, 600), (?, 'rptOther.rpt', '6) Total Ending Balance', 3, 700)", file, user)
        ' This audit row dates a change to order detail 1000 on 10 February, after the period.
        db.Exec("INSERT INTO tblOrderDetAudit VALUES (1, 1000, '2024-02-10 00:00:00', 0, 3, 2, 36, 24, 0, 0, 0, 0)")
        Using dialogs As New Dialogs
            Assert.Contains("Record selection formula: {tblInventoryReports.UserName} = '" & user & "'", RunDaldatec(dialogs, file, Chr(255) & "PickupDate=True"))
            Assert.Equal({Notice}, dialogs.Messages)
        End Using
        ' Beginning 6 = L100's 10 − the 4 picked for O12 in December. Ending 22 = 6 + 20 − 3 − 1.
        ' The current balance of 25 follows from 22 + L102's 5 − O11's 2.
        Assert.Equal({"**EndingBalance||25", "**Orders|0|-2", "**Receipts|0|5", "0) Beginning Balance|6|", "1) Total Receipts|20|0", "1) Total Receipts||",
                      "2) Total Distributions|-3|0", "2) Total Distributions||", "3) Total Positive Adjustments||", "4) Total Negative Adjustments|-1|0",
                      "4) Total Negative Adjustments||", "5) Total Transfers/Transforms In/Out||", "6) Total Ending Balance|22|", "6) Total Ending Balance||"},
                     WorkRows("RecordType, PeriodReceiptQty, CurrentQty", file))
    End Sub

    <Fact>
    Public Sub MovementAndChangeWorkFilesSplitPriorAndPeriod()
        AddInventory()
        Using dialogs As New Dialogs
            RunDaldatec(dialogs, "rptInventoryMovementOld.rpt")
            RunDaldatec(dialogs, "rptInventoryChangeList.rpt")
            ' The notice is counted once for each of the two different reports.
            Assert.Equal({Notice, Notice}, dialogs.Messages)
        End Using
        Const columns As String = "PriorReceiptQty, PeriodReceiptQty, PriorAdjustQty, PeriodAdjustQty, PriorShipQty, PeriodShipQty"
        ' Movement sums all logs: received 10 before and 20 during, adjusted −1 during, shipped 4
        ' before (O12) and 3 during (O10). O11's pick after the period appears in neither column.
        Assert.Equal({"10|20||||", "||0|-1||", "||||4|3"}, WorkRows(columns, "rptInventoryMovementOld.rpt"))
        ' The change list gives one set of rows per log. L102, received after January, shows 0 and
        ' 0, and L101's only pick (for O11) is after the period, giving 0 and 0.
        Assert.Equal({"100|10|0||||", "100|||||4|3", "101|0|20||||", "101|||0|-1||", "101|||||0|0", "102|0|0||||"},
                     WorkRows("LogID, " & columns, "rptInventoryChangeList.rpt"))
    End Sub
End Class
