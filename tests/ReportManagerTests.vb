Imports System.Linq
Imports System.Reflection
Imports Xunit
Imports clsReportInterface
Imports Infragistics.Win.UltraWinGrid

''' <summary>Part 001's report manager dialog (frmReport), driven from ComTest.Execute_Report as a host drives it.</summary>
Public Class ReportManagerTests
    Private ReadOnly db As New TestDb
    Private ReadOnly reports As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "reports-" & Guid.NewGuid().ToString("N"))).FullName
    Private ReadOnly machine As String = Environment.MachineName

    <Fact>
    Public Sub NamedReportWithParametersAsksForThemSavesThemAndPrintsWithThem()
        db.Exec("INSERT INTO tblReport VALUES (1, 'rptParams.rpt', 'Parameter Report', 'Agency', NULL)")
        db.Exec("INSERT INTO tblAgency (AgencyName) VALUES ('Soup Kitchen'), ('Bread Basket')")
        For Each p In {"PARAM1|DATE|Beginning|Beg Date||", "PARAM2|BOOLEAN|Closed too|Closed||", "PARAM3|NUMBER|Minimum|Minimum||",
                       "PARAM4|TEXT|Region|Region|North;South;West|", "PARAM5|TEXT|Agency|Agency|Select AgencyName from tblAgency order by AgencyName|",
                       "PARAM6|TEXT|Note|Note||none"}
            Dim v = p.Split("|"c)
            db.Exec("INSERT INTO tblReportDet VALUES (1, ?, ?, ?, ?, ?, ?)", v(0), v(1), v(2), "?" & v(3), If(v(4) = "", Nothing, v(4)), If(v(5) = "", Nothing, v(5)))
        Next
        db.Exec("INSERT INTO tblReportUse VALUES (7, 1, 'tester', ?, '2024-02-01 10:00:00', NULL)", machine)
        For Each p In {"Beg Date=2024-01-15", "Closed=True", "Minimum=25", "Region=South", "Agency=Bread Basket"}
            db.Exec("INSERT INTO tblReportUseParameter VALUES (7, ?, ?)", p.Split("="c)(0), p.Split("="c)(1))
        Next
        WriteReport("rptParams.rpt", "Title=Parameters", "Parameter=Beg Date|DateParameter|Beginning", "Parameter=Closed|BooleanParameter|Closed too",
                    "Parameter=Minimum|NumberParameter|Minimum", "Parameter=Region|StringParameter|Region",
                    "Parameter=Agency|StringParameter|Agency", "Parameter=Note|StringParameter|Note")
        Dim printer = "Office" & Guid.NewGuid().ToString("N")
        Dim host = NewHost("rptParams.rpt", "Print No Dialog", "Agency")
        host.OutputDestination = printer
        host.Copies = 1
        Dim shown As New List(Of String)

        Using d As New Dialogs
            d.OnForm("frmReport", Sub(f)
                                      Dim setup = CType(f.Controls.Find("TabSetup", True)(0), TabPage)
                                      For i = 1 To 6
                                          Dim c = setup.Controls.Find("PARAM" & i & "Value", True).Single()
                                          shown.Add(c.GetType().Name & ":" & If(TypeOf c Is CheckBox, CStr(CType(c, CheckBox).Checked),
                                                    If(TypeOf c Is DateTimePicker, CType(c, DateTimePicker).Value.ToString("yyyy-MM-dd"), c.Text)) &
                                                    If(TypeOf c Is ComboBox, "[" & String.Join(",", CType(c, ComboBox).Items.Cast(Of Object)) & "]", ""))
                                      Next
                                      CType(setup.Controls.Find("PARAM2Value", True)(0), CheckBox).Checked = False
                                      setup.Controls.Find("PARAM3Value", True)(0).Text = "40"
                                      setup.Controls.Find("PARAM4Value", True)(0).Text = "West"
                                      setup.Controls.Find("PARAM6Value", True)(0).Text = "weekly"
                                      Click(f, "cmdOK")
                                  End Sub)
            host.Execute_Report()
        End Using

        Assert.Equal({"DateTimePicker:2024-01-15", "CheckBox:True", "TextBox:25", "ComboBox:South[North,South,West]",
                      "ComboBox:Bread Basket[Bread Basket,Soup Kitchen]", "TextBox:none"}, shown)
        Dim saved = db.Table("SELECT ParameterName, ParameterValue FROM tblReportUseParameter WHERE ReportUseID = 7").Rows.Cast(Of DataRow).
            ToDictionary(Function(r) CStr(r(0)), Function(r) CStr(r(1)))
        Assert.Equal("False", saved("Closed"))
        Assert.Equal("40", saved("Minimum"))
        Assert.Equal("West", saved("Region"))
        Assert.Equal("weekly", saved("Note"))
        Assert.Equal(#1/15/2024#, CDate(saved("Beg Date")))
        Assert.NotEqual("2024-02-01 10:00:00", db.Table("SELECT LastRun FROM tblReportUse WHERE ReportUseID = 7").Rows(0)(0).ToString())
        Dim printed = IO.File.ReadAllText(IO.Path.Combine(Environment.GetEnvironmentVariable("CRYSTAL_PRINT_DIR"), printer & "-1.txt"))
        Assert.Contains("Title: Parameter Report", printed)
        Assert.Contains("Parameter Closed: False", printed)
        Assert.Contains("Parameter Minimum: 40", printed)
        Assert.Contains("Parameter Region: West", printed)
        Assert.Contains("Parameter Agency: Bread Basket", printed)
        Assert.Contains("Parameter Note: weekly", printed)
    End Sub

    ' A COM host hands empty strings, never null ones.
    Private Function NewHost(ByVal reportName As String, ByVal outputType As String, ByVal group As String, Optional ByVal application As String = "") As ComTest
        Return New ComTest With {.ConnectionString = db.ConnectionString, .UserID = "tester", .ReportLocation = reports, .CustomReportLocation = "",
                                 .ReportName = reportName, .OutputType = outputType, .ReportGroup = group, .Application = application,
                                 .SelectSQL = "", .FriendlySelectSQL = "", .Parameters = "", .AutoSQL = "", .OutputDestination = ""}
    End Function

    Private Sub WriteReport(ByVal name As String, ByVal ParamArray lines() As String)
        IO.File.WriteAllLines(IO.Path.Combine(reports, name), lines)
    End Sub

    Private Shared Sub Click(ByVal f As Form, ByVal name As String)
        CType(f.Controls.Find(name, True)(0), Button).PerformClick()
    End Sub
End Class
