Imports System.IO
Imports System.Linq
Imports Xunit
Imports clsReportInterface

''' <summary>Part 001's jobs, each run from ComTest as a host drives it.</summary>
Public Class ReportJobsTests
    Private ReadOnly db As New TestDb
    Private ReadOnly work As String = Path.Combine(Environ("APPDATA"), "jobs-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly reports As String = Path.Combine(work, "reports")
    Private ReadOnly custom As String = Path.Combine(work, "custom")

    Public Sub New()
        Directory.CreateDirectory(reports)
        Directory.CreateDirectory(custom)
    End Sub

    <Fact>
    Public Sub InitialLoadOpensTheDatabaseAndLeavesItOpen()
        Dim report As New ComTest With {.ConnectionString = db.ConnectionString, .UserID = "tester", .OutputType = "Initial LOAD"}
        report.Execute_Report()
        Assert.Equal(ConnectionState.Open, report.SQLConn.State)
        Assert.Contains("Data Source=" & db.Path, report.SQLConn.ConnectionString)
    End Sub

    <Fact>
    Public Sub DisplayWebDocumentWritesTheStoredBytesToTheUserFolderAndOpensThem()
        Dim bytes As Byte() = Enumerable.Range(0, 3000).Select(Function(i) CByte(i Mod 256)).ToArray()
        db.Exec("INSERT INTO tblWebDocument (WebDocumentID, FileName, BinaryData) VALUES (7, 'letter.pdf', ?)", bytes)
        Dim file As String = Path.Combine(UserFolder("viewer"), "letter.pdf")
        ' Mono's shell opens no document ("Access denied"), so Open_File fails and the user is told.
        Assert.Equal({"Can't open '" & file & "'"}, Run(New ComTest With {.UserID = "viewer", .OutputType = "Display Web Document", .WebDocumentID = "7"}))
        Assert.Equal(bytes, IO.File.ReadAllBytes(file))
    End Sub

    <Fact>
    Public Sub DisplayWebDocumentWritesNothingOutsideTheUserFolderNorForAMissingRow()
        db.Exec("INSERT INTO tblWebDocument (WebDocumentID, FileName, BinaryData) VALUES (8, '..\escape.pdf', ?)", New Byte() {1, 2, 3})
        Assert.Empty(Run(New ComTest With {.UserID = "viewer", .OutputType = "display web document", .WebDocumentID = "8"}))
        Assert.Empty(Run(New ComTest With {.UserID = "viewer", .OutputType = "display web document", .WebDocumentID = "9"}))
        Assert.False(File.Exists(Path.Combine(UserFolder(""), "escape.pdf")))
    End Sub

    Private Function Run(ByVal report As ComTest, Optional ByVal onForm As String = Nothing, Optional ByVal action As Action(Of Form) = Nothing) As List(Of String)
        report.ConnectionString = db.ConnectionString
        report.ReportLocation = reports
        report.CustomReportLocation = custom
        Using dialogs As New Dialogs
            If onForm IsNot Nothing Then dialogs.OnForm(onForm, action)
            report.Execute_Report()
            Return dialogs.Messages
        End Using
    End Function

    Private Shared Function UserFolder(ByVal userId As String) As String
        Return Path.Combine(Environ("APPDATA"), "FoodBank", "clsReportInterface", userId)
    End Function
End Class
