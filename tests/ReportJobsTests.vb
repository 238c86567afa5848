Imports Xunit
Imports clsReportInterface

''' <summary>Part 001's jobs, each run from ComTest as a host drives it.</summary>
Public Class ReportJobsTests
    Private ReadOnly db As New TestDb

    <Fact>
    Public Sub InitialLoadOpensTheDatabaseAndLeavesItOpen()
        Dim report As New ComTest With {.ConnectionString = db.ConnectionString, .UserID = "tester", .OutputType = "Initial LOAD"}
        report.Execute_Report()
        Assert.Equal(ConnectionState.Open, report.SQLConn.State)
        Assert.Contains("Data Source=" & db.Path, report.SQLConn.ConnectionString)
    End Sub
End Class
