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
            .ReportName = fileName, .OutputType = outputType}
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
End Class
