' These tests drive the report manager dialog (frmReport) and its clear-options dialog through
' ComTest.Execute_Report, as a host program would. Each test seeds its own TestDb and writes
' plain-text report files into a fresh temp folder. It registers OnForm callbacks that act on a
' form by name, runs Execute_Report inside the Dialogs scope, and records what it saw into lists.
' It then asserts on those lists, on database rows and on output files after the scope ends. Grid
' gestures are simulated by raising protected events on the DataGridView that each UltraGrid holds
' as its first child control.
Imports System.Linq
Imports System.Reflection
Imports Xunit
Imports clsReportInterface
Imports Infragistics.Win.UltraWinGrid

''' <summary>Part 001's report manager dialog (frmReport), driven from ComTest.Execute_Report as a host drives it.</summary>
Public Class ReportManagerTests
    ''' <summary>
    ''' xUnit builds a new instance of the class for each Fact, so every test gets an empty database
    ''' and nothing carries over between tests.
    ''' </summary>
    Private ReadOnly db As New TestDb
    ''' <summary>
    ''' A GUID-named folder unique to this instance. NewHost passes it as ReportLocation and
    ''' WriteReport writes into it, so the report files a test writes are the ones the host opens.
    ''' </summary>
    Private ReadOnly reports As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "reports-" & Guid.NewGuid().ToString("N"))).FullName
    ''' <summary>
    ''' Seeded into tblReportUse and expected back in tblReportOptions, so use and option rows are
    ''' tied to this machine.
    ''' </summary>
    Private ReadOnly machine As String = Environment.MachineName
    ''' <summary>
    ''' A random printer name keeps each test's print output file apart: PrintedText reads
    ''' "&lt;printer&gt;-1.txt" from CRYSTAL_PRINT_DIR.
    ''' </summary>
    Private ReadOnly printer As String = "Office" & Guid.NewGuid().ToString("N")

    <Fact>
    Public Sub NamedReportWithParametersAsksForThemSavesThemAndPrintsWithThem()
        ' Report 1 sits in group 'Agency', the same group NewHost is given below.
        db.Exec("INSERT INTO tblReport VALUES (1, 'rptParams.rpt', 'Parameter Report', 'Agency', NULL)")
        db.Exec("INSERT INTO tblAgency (AgencyName) VALUES ('Soup Kitchen'), ('Bread Basket')")
        ' Each spec is SortSelect|DataType|DisplayName|FieldName|list|default. PARAM4's semicolon
        ' list and PARAM5's SQL both give combo boxes. PARAM6 has only a default, 'none', and no
        ' saved value.
        For Each p In {"PARAM1|DATE|Beginning|Beg Date||", "PARAM2|BOOLEAN|Closed too|Closed||", "PARAM3|NUMBER|Minimum|Minimum||",
                       "PARAM4|TEXT|Region|Region|North;South;West|", "PARAM5|TEXT|Agency|Agency|Select AgencyName from tblAgency order by AgencyName|",
                       "PARAM6|TEXT|Note|Note||none"}
            Dim v = p.Split("|"c)
            ' FieldName is stored with a leading '?'. Empty list and default parts become NULL
            ' rather than empty strings.
            db.Exec("INSERT INTO tblReportDet VALUES (1, ?, ?, ?, ?, ?, ?)", v(0), v(1), v(2), "?" & v(3), If(v(4) = "", Nothing, v(4)), If(v(5) = "", Nothing, v(5)))
        Next
        ' Use record 7 belongs to user 'tester' on this machine. Its old LastRun is checked later
        ' to have changed.
        db.Exec("INSERT INTO tblReportUse VALUES (7, 1, 'tester', ?, '2024-02-01 10:00:00', NULL)", machine)
        ' Saved values are keyed by the FieldName without its '?'. Note has no saved value, so its
        ' default 'none' is what shows.
        For Each p In {"Beg Date=2024-01-15", "Closed=True", "Minimum=25", "Region=South", "Agency=Bread Basket"}
            db.Exec("INSERT INTO tblReportUseParameter VALUES (7, ?, ?)", p.Split("="c)(0), p.Split("="c)(1))
        Next
        ' A report file is key=value lines, and each Parameter line is name|type|prompt. The names
        ' here match the saved ParameterName values.
        WriteReport("rptParams.rpt", "Title=Parameters", "Parameter=Beg Date|DateParameter|Beginning", "Parameter=Closed|BooleanParameter|Closed too",
                    "Parameter=Minimum|NumberParameter|Minimum", "Parameter=Region|StringParameter|Region",
                    "Parameter=Agency|StringParameter|Agency", "Parameter=Note|StringParameter|Note")
        ' Although the output type is "Print No Dialog", the expected results need this handler to
        ' run, so frmReport is shown for a report with parameters.
        Dim host = NewHost("rptParams.rpt", "Print No Dialog", "Agency")
        host.OutputDestination = printer
        host.Copies = 1
        Dim shown As New List(Of String)

        Using d As New Dialogs
            ' The handler records each value control as "Type:value", adding "[items]" for combo
            ' boxes. It then edits four values and presses OK, which saves and prints.
            d.OnForm("frmReport", Sub(f)
                                      Dim setup = Find(Of TabPage)(f, "TabSetup")
                                      For i = 1 To 6
                                          Dim c = setup.Controls.Find("PARAM" & i & "Value", True).Single()
                                          ' A check box is read by Checked and a date picker as
                                          ' yyyy-MM-dd; any other control is read by its Text.
                                          shown.Add(c.GetType().Name & ":" & If(TypeOf c Is CheckBox, CStr(CType(c, CheckBox).Checked),
                                                    If(TypeOf c Is DateTimePicker, CType(c, DateTimePicker).Value.ToString("yyyy-MM-dd"), c.Text)) &
                                                    If(TypeOf c Is ComboBox, "[" & String.Join(",", CType(c, ComboBox).Items.Cast(Of Object)) & "]", ""))
                                      Next
                                      ' PARAM1 (date) and PARAM5 (agency) are left as loaded, so
                                      ' their saved values must come back unchanged.
                                      Find(Of CheckBox)(setup, "PARAM2Value").Checked = False
                                      Find(Of Control)(setup, "PARAM3Value").Text = "40"
                                      Find(Of Control)(setup, "PARAM4Value").Text = "West"
                                      Find(Of Control)(setup, "PARAM6Value").Text = "weekly"
                                      Click(f, "cmdOK")
                                  End Sub)
            host.Execute_Report()
        End Using

        ' Data types map to controls: DATE gives a DateTimePicker, BOOLEAN a CheckBox, NUMBER a
        ' TextBox, and TEXT gives a ComboBox when it has a list and a TextBox when it does not.
        ' The PARAM5 items come in query order, Bread Basket before Soup Kitchen.
        Assert.Equal({"DateTimePicker:2024-01-15", "CheckBox:True", "TextBox:25", "ComboBox:South[North,South,West]",
                      "ComboBox:Bread Basket[Bread Basket,Soup Kitchen]", "TextBox:none"}, shown)
        ' ToDictionary throws on a repeated key, so this also checks that each parameter name has
        ' only one saved row.
        Dim saved = db.Table("SELECT ParameterName, ParameterValue FROM tblReportUseParameter WHERE ReportUseID = 7").Rows.Cast(Of DataRow).
            ToDictionary(Function(r) CStr(r(0)), Function(r) CStr(r(1)))
        Assert.Equal("False", saved("Closed"))
        Assert.Equal("40", saved("Minimum"))
        Assert.Equal("West", saved("Region"))
        Assert.Equal("weekly", saved("Note"))
        ' Compared as a date because the test does not fix the stored text format.
        Assert.Equal(#1/15/2024#, CDate(saved("Beg Date")))
        ' Running the report must rewrite LastRun for the use record.
        Assert.NotEqual("2024-02-01 10:00:00", db.Table("SELECT LastRun FROM tblReportUse WHERE ReportUseID = 7").Rows(0)(0).ToString())
        Dim printed = PrintedText()
        ' The printed title is tblReport's description 'Parameter Report', not the file's own
        ' "Title=Parameters".
        Assert.Contains("Title: Parameter Report", printed)
        Assert.Contains("Parameter Closed: False", printed)
        Assert.Contains("Parameter Minimum: 40", printed)
        Assert.Contains("Parameter Region: West", printed)
        Assert.Contains("Parameter Agency: Bread Basket", printed)
        Assert.Contains("Parameter Note: weekly", printed)
    End Sub

    <Fact>
    Public Sub SetupTabAddsTheReportsMissingParametersAndRefusesLettersInNumbers()
        db.Exec("INSERT INTO tblReport VALUES (1, 'rptParams.rpt', 'Parameter Report', 'Agency', NULL)")
        ' Only PARAM1 is registered, while the report file declares both Minimum and Region, so
        ' Region is missing from the table.
        db.Exec("INSERT INTO tblReportDet VALUES (1, 'PARAM1', 'NUMBER', 'Minimum', '?Minimum', NULL, NULL)")
        WriteReport("rptParams.rpt", "Title=Parameters", "Parameter=Minimum|NumberParameter|Minimum", "Parameter=Region|StringParameter|Which region")
        Dim seen As New List(Of String)
        Using d As New Dialogs
            d.OnForm("frmReport", Sub(f)
                                      Dim setup = Find(Of Control)(f, "TabSetup")
                                      Dim number = Find(Of Control)(setup, "PARAM1Value")
                                      ' A KeyPress is raised for '7' and then 'x' on the NUMBER
                                      ' box. Handled=True means the key was refused.
                                      For Each key In "7x"
                                          Dim e As New KeyPressEventArgs(key)
                                          Raise(number, "OnKeyPress", e)
                                          seen.Add(key & "=" & e.Handled)
                                      Next
                                      ' For PARAM1 and PARAM2 this records the number of value
                                      ' controls and the label text. "1:Which region" shows that
                                      ' the missing parameter got one control, labelled with the
                                      ' report file's prompt.
                                      seen.Add(String.Join(",", From i In {1, 2} Select setup.Controls.Find("PARAM" & i & "Value", True).Length & ":" &
                                                                String.Join("", setup.Controls.Find("PARAM" & i & "Label", True).Select(Function(c) c.Text))))
                                      f.Close()
                                  End Sub)
            NewHost("rptParams.rpt", "Preview", "Agency").Execute_Report()
        End Using

        Assert.Equal({"7=False", "x=True", "1:Minimum,1:Which region"}, seen)
        ' The added row takes the next SortSelect, PARAM2. A StringParameter becomes TEXT, the
        ' prompt becomes DisplayName, and FieldName gets the usual '?'.
        Assert.Equal({"PARAM2", "TEXT", "Which region", "?Region"}, db.Table("SELECT SortSelect, DataType, DisplayName, FieldName FROM tblReportDet WHERE ReportID = 1 AND SortSelect = 'PARAM2'").Rows(0).ItemArray.Select(Function(v) CStr(v)))
    End Sub

    <Fact>
    Public Sub ManagerListsShownGroupsKeepsMyReportsSwitchesOutputRunsAndRemembersItsLayout()
        ' The food bank's name is expected as the Author of the printed report.
        db.Exec("INSERT INTO tblFoodBank (Name) VALUES ('Lakeside Food Bank')")
        ' Hidden has visibility 0. INTERNAL is marked 1, yet the expected group list leaves it out
        ' as well.
        db.Exec("INSERT INTO tblReportGroup VALUES ('Agency', 1), ('Finance', 1), ('Hidden', 0), ('INTERNAL', 1)")
        ' Report 5 has a NULL description and report 2 has the comment 'by month'. Budget gets no
        ' report file below, while Ledger and Notes do.
        db.Exec("INSERT INTO tblReport VALUES (1, 'rptAgencyList.rpt', 'Agency List', 'Agency', NULL), (2, 'rptLedger.rpt', 'Ledger', 'Finance', 'by month'), " &
                "(3, 'rptBudget.rpt', 'Budget', 'Finance', NULL), (4, 'rptSecret.rpt', 'Secret', 'INTERNAL', NULL), (5, 'rptNotes.rpt', NULL, 'Finance', NULL)")
        db.Exec("INSERT INTO tblMyReports VALUES (1, 'rptAgencyList.rpt', 'tester', 'Agency List')")
        WriteReport("rptLedger.rpt", "Title=Ledger file")
        WriteReport("rptNotes.rpt", "Title=Notes")
        ' An empty report name makes the host open the manager list rather than a single report.
        Dim host = NewHost("", "", "Agency", "Daldatec")
        host.OutputDestination = printer
        host.Copies = 1
        Dim seen As New List(Of String), myReports As New List(Of String), captions As New List(Of String)
        Using d As New Dialogs
            d.OnForm("frmReport", Sub(f)
                                      Dim combo = Find(Of ComboBox)(f, "cmbReports")
                                      Dim grid = Find(Of UltraGrid)(f, "DataGridReports")
                                      ' The group combo is bound to rows, so its items are
                                      ' DataRowViews. "**My Reports" comes first, then the groups.
                                      seen.Add(String.Join(",", combo.Items.Cast(Of DataRowView).Select(Function(r) r("ReportGroup"))))
                                      seen.Add(Descriptions(grid))
                                      ' Choosing Finance lists Ledger, Budget and then an empty
                                      ' cell for Notes, whose description is NULL.
                                      combo.SelectedValue = "Finance"
                                      seen.Add(Descriptions(grid))
                                      seen.Add(String.Join(",", grid.DisplayLayout.Bands(0).Columns.Where(Function(c) Not c.Hidden).Select(Function(c) c.Key)))
                                      ' Only the user's tblMyReports entries are shown, which is
                                      ' Agency List.
                                      Click(f, "cmdShowMyReports")
                                      seen.Add(Descriptions(grid))
                                      combo.SelectedValue = "Finance"
                                      ' Budget's report file is missing; afterwards the grid must
                                      ' be enabled again and the cursor back to the arrow.
                                      DoubleClick(grid, grid.Rows(1)) ' Budget's file is missing: the user is told and can go on
                                      seen.Add(grid.Enabled & "/" & (f.Cursor Is Cursors.Arrow))
                                      DoubleClick(grid, grid.Rows(2)) ' a report with no description
                                      ' A first click adds the selected Notes report to My Reports
                                      ' with an empty description, and the second click removes it
                                      ' again, so the button toggles.
                                      Click(f, "cmdMyReports")
                                      seen.Add(String.Join(",", db.Table("SELECT FileName || '=' || Description FROM tblMyReports WHERE UserName = 'tester' ORDER BY FileName").Rows.Cast(Of DataRow).Select(Function(r) r(0))))
                                      Click(f, "cmdMyReports")
                                      ' Ledger is opened. The loop then reads the caption before
                                      ' each click: first "Add...", which adds rptLedger.rpt, then
                                      ' "Remove...", which takes it out again.
                                      DoubleClick(grid, grid.Rows(0))
                                      For i = 1 To 2
                                          myReports.Add(Find(Of Control)(f, "cmdMyReports").Text)
                                          Click(f, "cmdMyReports")
                                          myReports.Add(String.Join(",", db.Table("SELECT FileName FROM tblMyReports WHERE UserName = 'tester' ORDER BY FileName").Rows.Cast(Of DataRow).Select(Function(r) r(0))))
                                      Next
                                      ' Each output radio button renames OK: Export to "Export",
                                      ' the printer choices to "Print", and Window to "Preview".
                                      For Each radio In {"RadioButtonExport", "RadioButtonPrinterSel", "RadioButtonWindow", "RadioButtonPrinterDefault"}
                                          Find(Of RadioButton)(f, radio).PerformClick()
                                          captions.Add(Find(Of Control)(f, "cmdOK").Text)
                                      Next
                                      ' With the default printer chosen, OK prints Ledger and the
                                      ' form stays open, so Visible is recorded as True.
                                      Click(f, "cmdOK")
                                      seen.Add(CStr(f.Visible))
                                      ' Sorting by Description, resizing and closing should all be
                                      ' saved as layout files under the user's folder, which the
                                      ' second run reads.
                                      ClickHeader(grid, "Description")
                                      f.Size = New Size(720, 640)
                                      f.Close()
                                  End Sub)
            host.Execute_Report()
        End Using

        Assert.Equal({"**My Reports,Agency,Finance", "Agency List", "Ledger,Budget,", "FileName,Description,Comment", "Agency List", "True/True",
                      "rptAgencyList.rpt=Agency List,rptNotes.rpt=", "True"}, seen)
        Assert.Equal({"Add Report to MyReports", "rptAgencyList.rpt,rptLedger.rpt", "Remove Report from MyReports", "rptAgencyList.rpt"}, myReports)
        Assert.Equal({"Export", "Print", "Preview", "Print"}, captions)
        Dim printed = PrintedText()
        Assert.Contains("Title: Ledger", printed)
        Assert.Contains("Author: Lakeside Food Bank", printed)
        ' The folder is APPDATA, then the company from ComTest's assembly attribute, then
        ' clsReportInterface, then the user id.
        Dim folder = IO.Path.Combine(Environment.GetEnvironmentVariable("APPDATA"), GetType(ComTest).Assembly.GetCustomAttribute(Of AssemblyCompanyAttribute)().Company, "clsReportInterface", "tester")
        Assert.Contains("Key=""Description""", IO.File.ReadAllText(IO.Path.Combine(folder, "Reports.ugd")))
        Assert.True(IO.File.Exists(IO.Path.Combine(folder, "Tables.ugd")) AndAlso IO.File.Exists(IO.Path.Combine(folder, "Fields.ugd")))
        Dim reopened As Size, sorted As String = ""
        ' The second run must reopen at 720x640 and keep the Description sort: Finance then reads
        ' empty (Notes), Budget, Ledger.
        Using d As New Dialogs
            d.OnForm("frmReport", Sub(f)
                                      reopened = f.Size
                                      Find(Of ComboBox)(f, "cmbReports").SelectedValue = "Finance"
                                      sorted = Descriptions(Find(Of UltraGrid)(f, "DataGridReports"))
                                      f.Close()
                                  End Sub)
            host.Execute_Report()
        End Using
        Assert.Equal(New Size(720, 640), reopened)
        Assert.Equal(",Budget,Ledger", sorted)
    End Sub

    <Fact>
    Public Sub OptionalSelectionIsEditedStoredAsFormulaAndRunWith()
        SeedOptions()
        Dim host = NewHost("", "", "Agency")
        ' Export writes to this file, which is read back as tab-separated lines.
        host.OutputDestination = IO.Path.Combine(reports, "out.txt")
        Dim seen As New List(Of String)
        Using d As New Dialogs
            d.OnForm("frmReport", Sub(f)
                                      OpenReport(f)
                                      Dim tables = Find(Of UltraGrid)(f, "DataGridTables")
                                      ' The tables grid has one row per registered field, shown as
                                      ' table display name plus field display name.
                                      seen.Add(String.Join(",", tables.Rows.Select(Function(r) r.Cells("Table Name").Value & "." & r.Cells("Field").Value)))
                                      OpenField(f, "Agency Ref")
                                      Dim values = Find(Of ComboBox)(f, "cmbValues")
                                      ' A COMBO field gets six comparison operators, with no
                                      ' Between; the NUMBER test below expects Between and Not
                                      ' Between as well.
                                      seen.Add(String.Join(",", Find(Of ComboBox)(f, "cmbOperator").Items.Cast(Of Object)))
                                      ' The value list comes from the field's SQL as Label=Value
                                      ' pairs in name order.
                                      seen.Add(String.Join(",", values.Items.Cast(Of DataRowView).Select(Function(r) r("Label") & "=" & r("Value"))))
                                      ' B2 is added under the starting operator, which the
                                      ' friendly text later reads as "is"; A1 is then added under
                                      ' Does Not Equal.
                                      values.SelectedValue = "B2"
                                      Click(f, "cmdAddValue")
                                      Find(Of Control)(f, "cmbOperator").Text = "Does Not Equal"
                                      values.SelectedValue = "A1"
                                      Click(f, "cmdAddValue")
                                      ' The field grid shows labels, not raw values.
                                      seen.Add(Descriptions(Find(Of UltraGrid)(f, "DataGridField"), "FriendlyFieldValue"))
                                      Click(f, "cmdSaveTableSelect")
                                      seen.Add(Descriptions(tables, "Field Selection"))
                                      Find(Of RadioButton)(f, "RadioButtonExport").PerformClick()
                                      Click(f, "cmdOK")
                                      f.Close()
                                  End Sub)
            host.Execute_Report()
        End Using

        Assert.Equal({"Agencies.Agency Ref,Agencies.Balance,Agencies.Gets Statements",
                      "Does Not Equal,Equals,Greater Than,Greater Than or Equals,Less Than,Less Than or Equals",
                      "Bread Basket=B2,Soup Kitchen=A1", "Bread Basket,Soup Kitchen", "Agencies: Agency Ref is NOT Soup Kitchen,,"}, seen)
        Dim selection = db.Table("SELECT SelectSQL, FriendlySelectSQL FROM tblTableSelect").Rows.Cast(Of DataRow).Single()
        ' Worked example: B2 under Equals becomes " (({...}='B2'))" and A1 under Does Not Equal
        ' becomes "({...}<>'A1')", and the two are joined with AND.
        Assert.Equal(" (({tblAgency.AgencyRef}='B2')) AND ({tblAgency.AgencyRef}<>'A1')", selection(0))
        Assert.Equal("Agencies: Agency Ref is Bread Basket AND Agencies: Agency Ref is NOT Soup Kitchen", selection(1))
        Dim exported = IO.File.ReadAllLines(host.OutputDestination)
        ' The export puts the report's own formula first and ANDs the saved selection onto it.
        Assert.Contains("Record selection formula" & vbTab & "{tblAgency.AgencyID} > 0 AND  (({tblAgency.AgencyRef}='B2')) AND ({tblAgency.AgencyRef}<>'A1')", exported)
        Assert.Contains("Comments" & vbTab & "Agencies: Agency Ref is Bread Basket AND Agencies: Agency Ref is NOT Soup Kitchen", exported)
    End Sub

    <Fact>
    Public Sub SelectionEditorDeletesResetsSavesAndUsesSavedSelections()
        SeedOptions()
        Dim seen As New List(Of String)
        Dim selectSql = Function() String.Join("|", db.Table("SELECT tblTableSelect.FriendlyName, SelectSQL FROM tblReportUseTableSelect " &
                                                            "JOIN tblTableSelect ON tblTableSelect.TableSelectID = tblReportUseTableSelect.TableSelectID").Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & r(1)))
        ' Every question box is answered Yes.
        Using d As New Dialogs With {.Answer = Function(text) DialogResult.Yes}
            d.OnForm("frmReport", Sub(f)
                                      OpenReport(f)
                                      OpenField(f, "Balance")
                                      ' A NUMBER field offers eight operators, and Between is
                                      ' selected by default.
                                      seen.Add(String.Join(",", Find(Of ComboBox)(f, "cmbOperator").Items.Cast(Of Object)) & "=" & Find(Of Control)(f, "cmbOperator").Text)
                                      ' Saving Balance with no values is expected to leave no
                                      ' linked selection for it.
                                      Click(f, "cmdSaveTableSelect")
                                      OpenField(f, "Agency Ref")
                                      Dim values = Find(Of ComboBox)(f, "cmbValues")
                                      Find(Of Control)(f, "cmbOperator").Text = "Equals"
                                      For Each v In {"A1", "B2"}
                                          values.SelectedValue = v
                                          Click(f, "cmdAddValue")
                                      Next
                                      Dim field = Find(Of UltraGrid)(f, "DataGridField")
                                      ' Selecting the A1 row and pressing Delete removes it and
                                      ' saves at once: the link now holds only B2, with an empty
                                      ' name.
                                      field.Rows.First(Function(r) CStr(r.Cells("FieldValue").Value) = "A1").Selected = True
                                      PressDelete(field)
                                      seen.Add(selectSql())
                                      ' cmdDeleteValue empties the field grid and blanks the SQL,
                                      ' but the link row stays.
                                      Click(f, "cmdDeleteValue")
                                      seen.Add(selectSql() & "/" & field.Rows.Count)
                                      values.SelectedValue = "A1"
                                      Click(f, "cmdAddValue")
                                      Find(Of Control)(f, "txtFriendlyName").Text = "Kitchen only"
                                      ' Saving under a friendly name writes it to the link, and
                                      ' the Table Selection column shows that name on all three
                                      ' field rows.
                                      Click(f, "cmdSaveTableSelect")
                                      seen.Add(selectSql() & "/" & Descriptions(Find(Of UltraGrid)(f, "DataGridTables"), "Table Selection"))
                                      OpenField(f, "Agency Ref")
                                      ' Clear All removes every link and hides the selection
                                      ' panel.
                                      Click(f, "cmdClearAll")
                                      seen.Add(selectSql() & "/" & Find(Of Control)(f, "pnlTablestuff").Visible)
                                      OpenField(f, "Agency Ref")
                                      Dim saved = Find(Of ComboBox)(f, "cmbTableSelectSaved")
                                      saved.SelectedIndex = 0
                                      ' Using saved selection 0 restores the link, and
                                      ' txtSelections shows a heading line followed by the
                                      ' friendly text.
                                      Click(f, "cmdUseTableSelect")
                                      seen.Add(selectSql() & "/" & Find(Of Control)(f, "txtSelections").Text.Replace(vbCr, "").Replace(vbLf, "|"))
                                      f.Close()
                                  End Sub)
            NewHost("", "", "Agency").Execute_Report()
        End Using

        Assert.Equal({"Between,Does Not Equal,Equals,Greater Than,Greater Than or Equals,Less Than,Less Than or Equals,Not Between=Between",
                      ": (({tblAgency.AgencyRef}='B2'))", ":/0", "Kitchen only: (({tblAgency.AgencyRef}='A1'))/Kitchen only,Kitchen only,Kitchen only",
                      "/False", "Kitchen only: (({tblAgency.AgencyRef}='A1'))/Optional Selections: |Agencies: Agency Ref is Soup Kitchen"}, seen)
    End Sub

    <Fact>
    Public Sub DeleteKeyOnTheTablesGridClearsWhatClearOptionsNames()
        SeedOptions()
        Dim seen As New List(Of String), choice As String = ""
        ' Snapshot as links / field SQL by FieldID / table SelectSQL, so each Delete choice shows
        ' which of the three levels it removed.
        Dim selections = Function() String.Join("|", db.Table("SELECT TableSelectID FROM tblReportUseTableSelect").Rows.Cast(Of DataRow).Select(Function(r) r(0))) & "/" &
                                    String.Join("|", db.Table("SELECT FieldID, SelectSQL FROM tblTableSelectField ORDER BY FieldID").Rows.Cast(Of DataRow).Select(Function(r) r(0) & r(1))) & "/" &
                                    CStr(db.Table("SELECT SelectSQL FROM tblTableSelect").Rows(0)(0))
        Using d As New Dialogs
            ' The handler reads the outer variable choice, which the For Each below assigns, so
            ' each Delete press gets the next answer.
            d.OnForm("frmClearOptions", Sub(c)
                                            Dim combo = Find(Of ComboBox)(c, "cmbClearType")
                                            seen.Add(String.Join(",", combo.Items.Cast(Of Object)) & "=" & combo.Text)
                                            combo.Text = choice
                                            Click(c, If(choice = "Cancel", "Cancel_Button", "OK_Button"))
                                        End Sub)
            d.OnForm("frmReport", Sub(f)
                                      OpenReport(f)
                                      For Each field In {"Agency Ref", "Balance"}
                                          OpenField(f, field)
                                          Find(Of Control)(f, "cmbOperator").Text = "Equals"
                                          ' Index 1 picks the second label in each field's query
                                          ' order: Soup Kitchen (A1) for Agency Ref, and 10 for
                                          ' Balance, where the order is -5 then 10.
                                          Find(Of ComboBox)(f, "cmbValues").SelectedIndex = 1
                                          Click(f, "cmdAddValue")
                                          Click(f, "cmdSaveTableSelect")
                                      Next
                                      Dim tables = Find(Of UltraGrid)(f, "DataGridTables")
                                      seen.Add(selections())
                                      ' Cancel leaves everything as it was. "Agency Ref (Field)"
                                      ' drops field 1 and its part of SelectSQL. "Agencies(Table)"
                                      ' drops only the link row.
                                      For Each choice In {"Cancel", "Agency Ref (Field)", "Agencies(Table)"}
                                          tables.Rows.First(Function(r) CStr(r.Cells("Field").Value) = "Agency Ref").Activate()
                                          PressDelete(tables)
                                          seen.Add(selections())
                                      Next
                                      f.Close()
                                  End Sub)
            NewHost("", "", "Agency").Execute_Report()
        End Using

        ' The offered list is the three clear types, with the field choice preselected.
        Dim offered = "Agency Ref (Field),Agencies(Table),All optional selections=Agency Ref (Field)"
        Assert.Equal({"1/1({tblAgency.AgencyRef}='A1')|2({tblAgency.Balance}=10)/ (({tblAgency.AgencyRef}='A1')) AND  (({tblAgency.Balance}=10))",
                      offered, "1/1({tblAgency.AgencyRef}='A1')|2({tblAgency.Balance}=10)/ (({tblAgency.AgencyRef}='A1')) AND  (({tblAgency.Balance}=10))",
                      offered, "1/2({tblAgency.Balance}=10)/ (({tblAgency.Balance}=10))",
                      offered, "/2({tblAgency.Balance}=10)/ (({tblAgency.Balance}=10))"}, seen)
    End Sub

    <Fact>
    Public Sub SavedOptionSetIsSavedOnOkPutBackByUseAndMarkedDeleted()
        SeedOptions()
        Dim host = NewHost("", "", "Agency")
        host.OutputDestination = IO.Path.Combine(reports, "out.txt")
        Dim seen As New List(Of String)
        Dim links = Function() String.Join("|", db.Table("SELECT TableSelectID FROM tblReportUseTableSelect").Rows.Cast(Of DataRow).Select(Function(r) r(0)))
        Using d As New Dialogs With {.Answer = Function(text) DialogResult.Yes}
            ' Deleting on the tables grid clears all optional selections.
            d.OnForm("frmClearOptions", Sub(c)
                                            Find(Of Control)(c, "cmbClearType").Text = "All optional selections"
                                            Click(c, "OK_Button")
                                        End Sub)
            d.OnForm("frmReport", Sub(f)
                                      OpenReport(f)
                                      OpenField(f, "Agency Ref")
                                      Find(Of ComboBox)(f, "cmbValues").SelectedValue = "A1"
                                      Click(f, "cmdAddValue")
                                      Click(f, "cmdSaveTableSelect")
                                      Find(Of Control)(f, "txtReportUseFriendlyName").Text = "Kitchen set"
                                      Find(Of RadioButton)(f, "RadioButtonExport").PerformClick()
                                      ' OK with the name set saves the option set and exports; the
                                      ' form stays open for the steps that follow.
                                      Click(f, "cmdOK")
                                      Dim sets = Find(Of ComboBox)(f, "cmbSavedOptionalParams")
                                      seen.Add(String.Join(",", sets.Items.Cast(Of DataRowView).Select(Function(r) r("FriendlyName"))) & "/" & links())
                                      Dim tables = Find(Of UltraGrid)(f, "DataGridTables")
                                      tables.Rows(0).Activate()
                                      ' The Delete key with "All optional selections" removes the
                                      ' link and empties txtSelections.
                                      PressDelete(tables)
                                      seen.Add(links() & "/" & Find(Of Control)(f, "txtSelections").Text)
                                      sets.SelectedIndex = 0
                                      ' Using the saved set puts back link 1, its name and the
                                      ' field selection text.
                                      Click(f, "cmdUseSavedParams")
                                      seen.Add(links() & "/" & Find(Of Control)(f, "txtReportUseFriendlyName").Text & "/" & Descriptions(tables, "Field Selection"))
                                      ' Deleting the set hides its panel. Its database row is
                                      ' kept, with a name that starts with "***".
                                      Click(f, "cmdDeleteReportOptionalSelect")
                                      seen.Add(CStr(Find(Of Control)(f, "pnlReportSelectionsUse").Visible))
                                      f.Close()
                                  End Sub)
            host.Execute_Report()
        End Using

        Assert.Equal({"Kitchen set/1", "/", "1/Kitchen set/Agencies: Agency Ref is Soup Kitchen,,", "False"}, seen)
        Dim saved = db.Table("SELECT ReportID, UserID, MachineName, FriendlyName, TableSelectID FROM tblReportOptions " &
                             "JOIN tblReportOptionsDet ON tblReportOptionsDet.ReportOptionsID = tblReportOptions.ReportOptionsID").Rows.Cast(Of DataRow).Single()
        Assert.Equal({"2", "tester", machine, "1"}, {saved(0), saved(1), saved(2), saved(4)}.Select(Function(v) CStr(v)))
        Assert.StartsWith("***", CStr(saved(3)))
        Assert.True(IO.File.Exists(host.OutputDestination))
    End Sub

    Private Sub SeedOptions()
        ' Report 2 is in the 'Agency' group that NewHost passes, so OpenReport's first row is this
        ' report.
        db.Exec("INSERT INTO tblReport VALUES (2, 'rptAgencies.rpt', 'Agency Balances', 'Agency', NULL)")
        db.Exec("INSERT INTO tblAgency (AgencyID, AgencyRef, AgencyName, Balance) VALUES (1, 'A1', 'Soup Kitchen', 10), (2, 'B2', 'Bread Basket', -5)")
        db.Exec("INSERT INTO tblTable VALUES (1, 'tblAgency', 'Agencies')")
        ' Three field kinds are seeded: COMBO and NUMBER, each with a Label/Value SQL, and BOOLEAN
        ' with none.
        db.Exec("INSERT INTO tblTableField VALUES (1, 1, 'AgencyRef', 'Agency Ref', 'COMBO', 0, 'Select AgencyName as Label, AgencyRef as Value from tblAgency order by AgencyName'), " &
                "(2, 1, 'Balance', 'Balance', 'NUMBER', 1, 'Select Balance as Label, Balance as Value from tblAgency order by Balance'), " &
                "(3, 1, 'GetStatements', 'Gets Statements', 'BOOLEAN', 0, NULL)")
        ' The report's own formula and table; the formula is expected at the front of the exported
        ' selection formula.
        WriteReport("rptAgencies.rpt", "Title=Agencies", "Formula={tblAgency.AgencyID} > 0", "Table=tblAgency")
    End Sub

    ' Double-clicks the report in the manager's list, which sets up its tabs.
    Private Shared Sub OpenReport(ByVal f As Form)
        Dim grid = Find(Of UltraGrid)(f, "DataGridReports")
        DoubleClick(grid, grid.Rows(0))
    End Sub

    ' Double-clicks a field's row on the Options tab, which opens the selection editor.
    Private Shared Sub OpenField(ByVal f As Form, ByVal field As String)
        Dim grid = Find(Of UltraGrid)(f, "DataGridTables")
        DoubleClick(grid, grid.Rows.First(Function(r) CStr(r.Cells("Field").Value) = field))
    End Sub

    ' A COM host hands empty strings, never null ones.
    Private Function NewHost(ByVal reportName As String, ByVal outputType As String, ByVal group As String, Optional ByVal application As String = "") As ComTest
        ' ReportLocation points at this instance's temp folder, and the user is always 'tester',
        ' which the database queries filter on.
        Return New ComTest With {.ConnectionString = db.ConnectionString, .UserID = "tester", .ReportLocation = reports, .CustomReportLocation = "",
                                 .ReportName = reportName, .OutputType = outputType, .ReportGroup = group, .Application = application,
                                 .SelectSQL = "", .FriendlySelectSQL = "", .Parameters = "", .AutoSQL = "", .OutputDestination = ""}
    End Function

    Private Sub WriteReport(ByVal name As String, ByVal ParamArray lines() As String)
        IO.File.WriteAllLines(IO.Path.Combine(reports, name), lines)
    End Sub

    Private Function PrintedText() As String
        ' Only the first output file for this printer is read.
        Return IO.File.ReadAllText(IO.Path.Combine(Environment.GetEnvironmentVariable("CRYSTAL_PRINT_DIR"), printer & "-1.txt"))
    End Function

    ' What the grid's window shows in the column, row by row.
    Private Shared Function Descriptions(ByVal grid As UltraGrid, Optional ByVal column As String = "Description") As String
        ' The UltraGrid here holds a DataGridView as its first child. FormattedValue gives the
        ' displayed text, so a NULL shows as an empty item.
        Return String.Join(",", CType(grid.Controls(0), DataGridView).Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(column).FormattedValue))
    End Function

    ' A left click on the column's header, which sorts by it.
    Private Shared Sub ClickHeader(ByVal grid As UltraGrid, ByVal column As String)
        Dim view = CType(grid.Controls(0), DataGridView)
        ' Row index -1 targets the column header row of the view.
        MouseAt(view, -1, view.Columns(column).Index, True)
    End Sub

    ' What a user's double-click on a row does: the row becomes active, then the grid's view reports the double-click.
    Private Shared Sub DoubleClick(ByVal grid As UltraGrid, ByVal row As UltraGridRow)
        row.Activate()
        Dim view = CType(grid.Controls(0), DataGridView)
        ' The event uses the view's current cell after Activate, so the reported row is the
        ' activated one.
        Raise(view, "OnCellDoubleClick", New DataGridViewCellEventArgs(view.CurrentCell.ColumnIndex, view.CurrentCell.RowIndex))
    End Sub

    Private Shared Sub PressDelete(ByVal grid As UltraGrid)
        ' Delete is raised on the inner view's KeyDown, where the tests expect the delete and
        ' clear handling.
        Raise(CType(grid.Controls(0), DataGridView), "OnKeyDown", New KeyEventArgs(Keys.Delete))
    End Sub

    Private Shared Sub Click(ByVal f As Form, ByVal name As String)
        ' PerformClick goes through the button's normal Click handler.
        Find(Of Button)(f, name).PerformClick()
    End Sub
End Class
