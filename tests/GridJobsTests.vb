' Tests an InteropUserControl hosted on a WinForms form over a fresh TestDb. Each test seeds
' tables, then calls Host, which sets the control's pass properties, records its events as strings
' in events and loads a query. The test then acts on the inner DataGridView by calling its
' protected On... handlers through reflection. Assertions check what Shown reads off the view, the
' recorded event strings and the message boxes Dialogs answered. The grid, view and control fields
' are set only by Host, so every helper that uses them needs Host first. Files the control saves
' go to a temporary folder made for the test.
Imports System.Linq
Imports System.Reflection
Imports Microsoft.Win32
Imports Xunit
Imports Infragistics.Win.UltraWinGrid
Imports WinGridInterop

''' <summary>Part 002's jobs, each run from an InteropUserControl hosted on a form as the COM host does.</summary>
Public Class GridJobsTests
    Implements IDisposable

    ''' <summary>
    ''' Shared load query; the tests expect only AgencyName, AgencyRef and Balance to show, so both
    ''' ID columns end up hidden.
    ''' </summary>
    Private Const Agencies As String = "SELECT AgencyID, AgencyName, AgencyRef, Balance, ParentAgencyID FROM tblAgency"
    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so every test gets its own database,
    ''' folder, form and Dialogs.
    ''' </summary>
    Private ReadOnly db As New TestDb
    ''' <summary>
    ''' Passed to the control as passFilesPath; the Excel export (Build.xls) and the saved layout
    ''' (Agencies3.ugd) are written here.
    ''' </summary>
    Private ReadOnly files As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "grid-" & Guid.NewGuid().ToString("N"))).FullName
    Private ReadOnly form As New Form With {.Size = New Size(900, 500)}
    ''' <summary>
    ''' Its timer starts at construction, so message boxes opened while Host loads are already
    ''' answered and recorded.
    ''' </summary>
    Private ReadOnly dialogs As New Dialogs
    ''' <summary>
    ''' One string per control event, in the order raised, formatted by the handlers Host adds.
    ''' </summary>
    Private ReadOnly events As New List(Of String)
    Private control As InteropUserControl
    Private grid As UltraGrid
    Private view As DataGridView

    Public Sub New()
        ' CreditApplyPrompt starts at 1; the order-menu test sets it to 0.
        db.Exec("INSERT INTO tblFoodBank (Name, CreditApplyPrompt) VALUES ('Food Bank', 1)")
        ' AgencyRef 'N' marks 5 and 9, 'S' marks 8 and 11; only 5 (12.5) and 8 (40.25) have a
        ' balance above 10, which the replenish test relies on.
        db.Exec("INSERT INTO tblAgency VALUES (5, 'N', 'Oak Pantry', 12.5, 0, 0), (8, 'S', 'Bread Bank', 40.25, 0, 0), " &
                "(9, 'N', 'Brook Shelter', 3.75, 0, 0), (11, 'S', 'Apple Hub', 0.5, 0, 0)")
        ' Group 1 serves nameMenu "Agency" and group 2 "Orders".
        db.Exec("INSERT INTO tblRClickMenuGroup VALUES (1, 'Agency'), (2, 'Orders')")
        ' The third value orders items within a group: Edit Agency (1) comes before Statements
        ' (2), matching the tag order the menu test expects.
        db.Exec("INSERT INTO tblRClickMenuDet VALUES (1, 1, 2, 'Statements', 'PrintReports1', 'rptStatement.rpt', 'tblAgency'), " &
                "(2, 1, 1, 'Edit Agency', 'AgencyEdit', NULL, NULL), (3, 2, 1, 'Confirm', 'Order1Confirm', NULL, NULL), " &
                "(4, 2, 2, 'Apply Credits', 'Order1ApplyCredits', NULL, NULL)")
    End Sub

    <Fact>
    Public Sub LoadShowsTheQueryRowsReadOnlyWithIDsHiddenAndFormats()
        db.Exec("INSERT INTO tblOrder (OrderID, OrderRef, AgencyID, PickupDate, SumSFee) VALUES (1, 'P-1', 5, '2024-03-07 14:30:00', 12.5), (2, 'P-2', 8, '2024-04-01 09:00:00', 7.25)")
        ' OrderID (the key) and AgencyID are expected hidden, and the aliases become the headers.
        Host("SELECT OrderID, OrderRef AS [Pallet ID], AgencyID, PickupDate, SumSFee AS [$] FROM tblOrder ORDER BY OrderID", "OrderID", "Orders", "Orders")
        ' Dates are expected as MM/dd/yyyy with the time dropped, and the $ column as currency in
        ' the current culture.
        Assert.Equal({"Pallet ID|PickupDate|$", "P-1|03/07/2024|" & 12.5D.ToString("c"), "P-2|04/01/2024|" & 7.25D.ToString("c")}, Shown())
        With grid.DisplayLayout.Override
            ' Compared as one array in the order AllowUpdate, AllowDelete, AllowRowFiltering.
            Assert.Equal({Infragistics.Win.DefaultableBoolean.False, Infragistics.Win.DefaultableBoolean.False, Infragistics.Win.DefaultableBoolean.True}, {.AllowUpdate, .AllowDelete, .AllowRowFiltering})
            Assert.Equal(HeaderClickAction.SortMulti, .HeaderClickAction)
        End With
        Assert.Same(grid.Rows(0), grid.ActiveRow)
        Assert.True(grid.Rows(0).Selected)
        ' A load raises SendRecordCount once with the row count; nothing else is raised.
        Assert.Equal({"SendRecordCount 2"}, events)
    End Sub

    <Fact>
    Public Sub ReplenishGridMarksExtraColumnWhereSelectedIsY()
        Host("SELECT AgencyID, CASE WHEN Balance > 10 THEN 'Y' ELSE 'N' END AS Selected, 1 AS ExtraColumn FROM tblAgency ORDER BY AgencyID", gridName:="Replenish")
        ' With Balance > 10, agencies 5 and 8 get 'Y', so only the first two rows have ExtraColumn
        ' set.
        Assert.Equal({True, True, False, False}, grid.Rows.Select(Function(r) CBool(r.Cells("ExtraColumn").Value)))
    End Sub

    <Fact>
    Public Sub DoubleClickOrEnterOnARowSendsItsKey()
        Host(Agencies)
        ' Row 2 in insertion order is agency 9.
        DoubleClick(2)
        Assert.Equal(9, control.passID)
        MouseAt(0, 1, True)
        Press(Keys.Enter)
        ' SendIGridID carries the key, passGridName, passCurrentSQL (3) and the band index (0).
        Assert.Equal({"SendRecordCount 4", "SendIGridID 9 Agencies 3 0", "SendIGridID 5 Agencies 3 0"}, events)
        Assert.Equal({5, 0}, {control.passID, control.passBandIndex})
    End Sub

    <Fact>
    Public Sub RowWithoutTheKeyColumnOpensNothing()
        ' The Agencies query has no OrderID column, so the row has no key to send.
        Host(Agencies, columnID:="OrderID")
        DoubleClick(1)
        Assert.Equal({"This row does not activate any forms!"}, dialogs.Messages)
        Assert.Equal({"SendRecordCount 4"}, events)
    End Sub

    <Fact>
    Public Sub ContextMenuCopiesExportsAndSendsReportsAndItems()
        Host(Agencies)
        ' Two fixed items and a spacer come first, then the group 1 items for nameMenu "Agency" in
        ' their order.
        Assert.Equal({"Copy", "GridDataToExcel", "-SPACER-", "AgencyEdit", "PrintReports1"}, OpenMenu().Select(Function(i) CStr(i.Tag)))
        ' Selects row 1 (Bread Bank) so Copy has one row: the visible headers, then its cells,
        ' each followed by a tab.
        MouseAt(1, 1, True)
        MenuClick("Copy")
        Assert.Equal("AgencyName" & vbTab & "AgencyRef" & vbTab & "Balance" & vbTab & vbCrLf & "Bread Bank" & vbTab & "S" & vbTab & 40.25D.ToString("c") & vbTab & vbCrLf, Clipboard.GetText())
        MenuClick("GridDataToExcel")
        Dim sheet As New Xml.XmlDocument
        ' The export is read as XML: one worksheet named after the grid caption, and 5 rows, the
        ' header plus the four agencies.
        sheet.Load(IO.Path.Combine(files, "Build.xls"))
        Assert.Equal("Agencies", sheet.GetElementsByTagName("Worksheet")(0).Attributes("ss:Name").Value)
        Assert.Equal(5, sheet.GetElementsByTagName("Row").Count)
        FilterBy("AgencyRef", "N")
        MenuClick("PrintReports1")
        MenuClick("AgencyEdit")
        ' Skip(2) drops the load and filter counts. The report filter lists only the filtered rows
        ' (5 and 9), while AgencyEdit sends the active row's key, 8, still active from the earlier
        ' click; the handler joins its arguments with no separator, so the spaces come from the
        ' control.
        Assert.Equal({"RClickReport ({tblAgency.AgencyID} = 5 OR {tblAgency.AgencyID} = 9) rptStatement.rpt", "RClickMenu AgencyEdit 8"}, events.Skip(2))
    End Sub

    <Fact>
    Public Sub OrderMenuItemsFollowPermissionCreditPromptAndService()
        db.Exec("UPDATE tblFoodBank SET CreditApplyPrompt = 0")
        db.Exec("INSERT INTO tblOrder (OrderID, OrderRef) VALUES (1, 'P-1')")
        ' nameMenu "Orders" picks menu group 2.
        Host("SELECT OrderID, OrderRef FROM tblOrder", "OrderID", "Orders", "Orders")
        Dim items = OpenMenu()
        Assert.Equal({"Order1Confirm", "Order1ApplyCredits"}, items.Skip(3).Select(Function(i) CStr(i.Tag)))
        ' items(3) is Confirm and items(4) Apply Credits. With no permission row Confirm is
        ' disabled, and Apply Credits is hidden while no tblReport row exists.
        Assert.Equal({False, False}, {items(3).Enabled, items(4).Available})
        ' Granting tester the Confirm permission enables that item alone.
        db.Exec("INSERT INTO tblUserMenu VALUES ('tester', 'mnuActionsOPConfirm')")
        items = OpenMenu()
        Assert.Equal({True, False}, {items(3).Enabled, items(4).Available})
        db.Exec("INSERT INTO tblReport (ReportGroup) VALUES ('GL')")
        db.Exec("DELETE FROM tblUserMenu")
        items = OpenMenu()
        ' After a 'GL' report row exists Apply Credits shows; the expected state has Confirm still
        ' enabled after the permission row is deleted.
        Assert.Equal({True, True}, {items(3).Enabled, items(4).Available})
    End Sub

    <Fact>
    Public Sub UserQueryMenuEditsColumnsAndAppliesTheMembershipFee()
        db.Exec("INSERT INTO tblQueryTemplate VALUES (3, 'Agency Membership Fee')")
        db.Exec("INSERT INTO tblUserQuery VALUES (7, 3)")
        ' nameMenu "mnuQuery7" makes the menu come from user query 7 and its template instead of a
        ' tblRClickMenuDet group.
        Host(Agencies, columnID:="AgencyRef", nameMenu:="mnuQuery7")
        ' The template name becomes a tag with its spaces dropped.
        Assert.Equal({"Copy", "GridDataToExcel", "-SPACER-", "mnuQuery7", "mnuQueryAgencyMembershipFee"}, OpenMenu().Select(Function(i) CStr(i.Tag)))
        FilterBy("AgencyRef", "S")
        MenuClick("mnuQuery7")
        MenuClick("mnuQueryAgencyMembershipFee")
        ' With AgencyRef as key column the query item sends ID 0; the fee filter lists the 'S'
        ' agencies by AgencyID.
        Assert.Equal({"RClickMenu mnuQuery7 0", "ApplySpecialFee (tblAgency.AgencyID = 8 OR tblAgency.AgencyID = 11) "}, events.Skip(2))
        ' The test expects the control to have switched its key column to AgencyID by now.
        Assert.Equal("AgencyID", control.passColumnID)
    End Sub

    <Fact>
    Public Sub FiltersSortAndColumnMovesAreSavedAndComeBackOnTheNextLoad()
        Host(Agencies)
        FilterBy("AgencyRef", "N")
        ' A filtered column's header is marked with MenuHighlight; the others keep no colour.
        Assert.Equal({SystemColors.MenuHighlight, Color.Empty, Color.Empty}, {"AgencyRef", "AgencyName", "Balance"}.Select(Function(k) grid.DisplayLayout.Bands(0).Columns(k).Header.Appearance.BackColor))
        MouseAt(-1, Column("AgencyName"), True) ' sorts by name, then Balance's header is dragged before it
        ' Pressing on Balance's header and releasing on AgencyName's moves Balance into first
        ' place.
        Raise("OnMouseDown", MouseAt(-1, Column("Balance"), False))
        Dialogs.WaitFor(Function() False, 1) ' the header is held while the view repaints
        Raise("OnMouseUp", MouseAt(-1, Column("AgencyName"), False))
        Assert.True(HeadersOnScreenAreCurrent())
        Dim filtered = {"Balance|AgencyName|AgencyRef", 3.75D.ToString("c") & "|Brook Shelter|N", 12.5D.ToString("c") & "|Oak Pantry|N"}
        Assert.Equal(filtered, Shown())
        ' The layout file name joins passGridName and passCurrentSQL (3).
        Assert.True(IO.File.Exists(IO.Path.Combine(files, "Agencies3.ugd")))
        control.InitializeDataGridView(Agencies)
        ' A reload of the same query must bring back the saved filter, sort and column order.
        Assert.Equal(filtered, Shown())
        Dim clear = CType(control.Controls.Find("cmdAction", True)(0), Button)
        ' cmdAction is expected inside the control's client area, where the user can reach it.
        Assert.True(control.ClientRectangle.Contains(clear.Bounds)) ' in sight with the control at the top of its form
        ' Clears the saved filter; after the next reload all four rows show, still sorted by name.
        clear.PerformClick()
        Assert.Equal(Color.Empty, grid.DisplayLayout.Bands(0).Columns("AgencyRef").Header.Appearance.BackColor)
        control.InitializeDataGridView(Agencies)
        Assert.Equal({"Apple Hub", "Bread Bank", "Brook Shelter", "Oak Pantry"}, Shown().Skip(1).Select(Function(r) r.Split("|"c)(1)))
        ' Counts per step: load 4, filter 2, reload 2, clear 4, reload 4.
        Assert.Equal({"SendRecordCount 4", "SendRecordCount 2", "SendRecordCount 2", "SendRecordCount 4", "SendRecordCount 4"}, events)
    End Sub

    <Fact>
    Public Sub KeysSelectAllStoreTheKeyAndFindRows()
        Dim prompts As New List(Of String)
        ' The find dialog is a form titled after the grid caption; the action types "br" into its
        ' first text box and accepts it.
        dialogs.OnForm("Agencies", Sub(f)
                                       prompts.Add(f.Controls.OfType(Of Label).First().Text)
                                       f.Controls.OfType(Of TextBox).First().Text = "br"
                                       f.AcceptButton.PerformClick()
                                   End Sub)
        ' Messages gets each text before Answer runs, so the first "start from the top" box is
        ' answered Yes and every later one No.
        dialogs.Answer = Function(text) If(dialogs.Messages.Count = 1, DialogResult.Yes, DialogResult.No)
        Host(Agencies)
        ' Ctrl+A selects all four rows.
        Press(Keys.Control Or Keys.A)
        Assert.Equal(4, grid.Selected.Rows.Count)
        MouseAt(2, 1, True)
        ' Shift+F10 acts on the clicked row, agency 9, and stores its key.
        Press(Keys.Shift Or Keys.F10)
        Assert.Equal(9, control.passID)
        MouseAt(0, 1, True)
        Dim found As New List(Of String)
        ' Starting on Oak Pantry, the first two finds reach Bread Bank and Brook Shelter. At the
        ' end, Yes restarts at Bread Bank, then Brook Shelter again, and No keeps Brook Shelter;
        ' each found row is painted yellow.
        For i = 1 To 5 ' at the end, Yes searches again from the top and No stays
            Press(Keys.Control Or Keys.F)
            found.Add(grid.ActiveRow.Cells("AgencyName").Value & " " & grid.ActiveRow.Appearance.BackColor.Name)
        Next
        Assert.Equal({"Bread Bank Yellow", "Brook Shelter Yellow", "Bread Bank Yellow", "Brook Shelter Yellow", "Brook Shelter Yellow"}, found)
        Assert.Equal(Enumerable.Repeat("Find What?", 5), prompts)
        Assert.Equal({"Do you want to start from the top? ", "Do you want to start from the top? "}, dialogs.Messages)
    End Sub

    <Fact>
    Public Sub TypingMovesToTheFirstRowStartingWithTheLetters()
        Host(Agencies)
        ' Sorting by name gives Apple Hub, Bread Bank, Brook Shelter, Oak Pantry.
        MouseAt(-1, Column("AgencyName"), True)
        Dim names As New List(Of String)
        ' "b" finds Bread Bank and "ro" extends it to "bro", which finds Brook Shelter. Escape
        ' keeps the row. "o" finds Oak Pantry, and after the 800 ms pause "a" starts afresh and
        ' finds Apple Hub.
        For Each typed In {"b", "ro", Nothing, "o", "a"}
            If typed Is Nothing Then Press(Keys.Escape) Else TypeText(typed)
            names.Add(grid.ActiveRow.Cells("AgencyName").Value)
            Threading.Thread.Sleep(If(typed = "o", 800, 0))
        Next
        Assert.Equal({"Bread Bank", "Brook Shelter", "Brook Shelter", "Oak Pantry", "Apple Hub"}, names)
    End Sub

    <Fact>
    Public Sub TypeAheadDelayComesFromTheKeyDelaySetting()
        ' The delay is read while Host loads, so deleting the setting right after still leaves
        ' 2000 ms in force and keeps it from reaching other tests.
        SaveSetting(Application.ProductName, "Settings", "KeyDelay", "2000")
        Host(Agencies)
        DeleteSetting(Application.ProductName, "Settings", "KeyDelay")
        TypeText("o")
        Threading.Thread.Sleep(800)
        ' Within 2000 ms the letters join to "oa", which no name starts with, so the active row
        ' stays Oak Pantry.
        TypeText("a")
        Assert.Equal("Oak Pantry", grid.ActiveRow.Cells("AgencyName").Value)
    End Sub

    <Fact>
    Public Sub RestingOnACellShowsItsValueAfter400ms()
        Host(Agencies)
        ' The control keeps its ToolTip in a private field, read here through reflection.
        Dim tip = CType(GetType(InteropUserControl).GetField("tooltip", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(control), ToolTip)
        Raise("OnCellMouseEnter", New DataGridViewCellEventArgs(Column("AgencyName"), 0))
        Threading.Thread.Sleep(200)
        ' Leaving after 200 ms, short of 400, must cancel the pending tip.
        Raise("OnCellMouseLeave", New DataGridViewCellEventArgs(Column("AgencyName"), 0))
        Dialogs.WaitFor(Function() False, 1)
        Assert.Equal("", tip.GetToolTip(grid))
        Dim watch = Stopwatch.StartNew()
        Raise("OnCellMouseEnter", New DataGridViewCellEventArgs(Column("AgencyName"), 1))
        Assert.True(Dialogs.WaitFor(Function() tip.GetToolTip(grid) = "Bread Bank", 2))
        ' The tip for row 1 may not appear before 400 ms have passed.
        Assert.InRange(watch.ElapsedMilliseconds, 400, 2000)
    End Sub

    <Fact>
    Public Sub PublicCallsWorkOnTheLoadedGrid()
        Host(Agencies)
        ' Counted through /proc, so this test needs Linux.
        Dim before = DatabaseHandles()
        control.InitializeDataGridView(Agencies)
        Assert.Equal(before, DatabaseHandles()) ' a reload closes the connections it replaces
        control.SelectAll()
        Assert.Equal(4, grid.Selected.Rows.Count)
        FilterBy("AgencyRef", "S")
        ' Return_IDs builds an OR filter from the filtered rows' keys: 8 and 11.
        Assert.Equal("(tblAgency.AgencyID = 8 OR tblAgency.AgencyID = 11)", control.Return_IDs())
        MouseAt(1, 1, True)
        ' The filtered rows are Bread Bank then Apple Hub, so the row clicked is Apple Hub.
        Assert.Equal("Apple Hub", control.GetCellValue("AgencyName"))
        grid.DisplayLayout.Bands(0).Columns("AgencyID").Hidden = False
        ' HideIDs must hide AgencyID again after it was made visible.
        control.HideIDs()
        control.Refresh_Grid()
        Assert.Equal({"AgencyName|AgencyRef|Balance", "Bread Bank|S|" & 40.25D.ToString("c"), "Apple Hub|S|" & 0.5D.ToString("c")}, Shown())
        control.passColumnID = "OrderID"
        ' With a key column the query lacks, Return_IDs gives an empty string.
        Assert.Equal("", control.Return_IDs())
        control.Terminate()
        Assert.Equal(0, view.RowCount)
        ' Terminate must empty the view and close every handle on the database file.
        Assert.Equal(0, DatabaseHandles())
    End Sub

    <Fact>
    Public Sub CheckSecurity2GrantsOnlyTheUsersMenus()
        db.Exec("INSERT INTO tblUserMenu VALUES ('tester', 'mnuOrders'), ('other', 'mnuAgency')")
        Host(Agencies)
        ' The second argument decides whether a refusal shows a message, as the next two calls
        ' show.
        Assert.True(control.Check_Security2("mnuOrders", True))
        Assert.False(control.Check_Security2("mnuAgency", False))
        Assert.Empty(dialogs.Messages)
        Assert.False(control.Check_Security2("mnuAgency", True))
        Assert.Equal({"You do not have permission to access this function!"}, dialogs.Messages)
    End Sub

    <Fact>
    Public Sub ComRegistrationWritesAndRemovesTheActiveXKeys()
        Dim t = GetType(InteropUserControl)
        Dim methods = t.GetMethods(BindingFlags.NonPublic Or BindingFlags.Static)
        ' The registration functions are private static methods found by their COM attributes and
        ' called as regasm would, with the type; they write to this process's ClassesRoot.
        methods.Single(Function(m) m.IsDefined(GetType(Runtime.InteropServices.ComRegisterFunctionAttribute), False)).Invoke(Nothing, {t})
        Using key = Registry.ClassesRoot.OpenSubKey("CLSID\{" & InteropUserControl.ClassId & "}")
            Assert.All({"Control", "MiscStatus", "ToolboxBitmap32", "TypeLib", "Version"}, Sub(n) Assert.NotNull(key.OpenSubKey(n)))
            Assert.Equal("131457", key.OpenSubKey("MiscStatus\1").GetValue(""))
            Assert.Equal("{8490fc13-03c8-401b-a34d-6595bfd43581}", key.OpenSubKey("TypeLib").GetValue(""))
            Assert.Equal(t.Assembly.Location & ", 101", key.OpenSubKey("ToolboxBitmap32").GetValue(""))
        End Using
        methods.Single(Function(m) m.IsDefined(GetType(Runtime.InteropServices.ComUnregisterFunctionAttribute), False)).Invoke(Nothing, {t})
        ' Unregistering leaves the CLSID key in place but with none of its subkeys.
        Assert.Empty(Registry.ClassesRoot.OpenSubKey("CLSID\{" & InteropUserControl.ClassId & "}").GetSubKeyNames())
    End Sub

    ' Hosts the control on the form as the COM host does, and loads the query.
    Private Sub Host(ByVal query As String, Optional ByVal columnID As String = "AgencyID", Optional ByVal gridName As String = "Agencies", Optional ByVal nameMenu As String = "Agency")
        ' Points the control's settings at the test database, so InitServers connects there.
        SaveSetting("NFBSDataServer", "Settings", "SYSDBPath", db.AdoConnectionString)
        ' passCurrentSQL 3 turns up in the layout file name and in SendIGridID; passGridCaption
        ' names the find dialog and the exported sheet.
        control = New InteropUserControl With {.Dock = DockStyle.Fill, .passConnectionString = db.AdoConnectionString, .passUserName = "tester",
            .passGridName = gridName, .passNameMenu = nameMenu, .passColumnID = columnID, .passFilesPath = files, .passGridCaption = gridName, .passCurrentSQL = 3}
        ' Handlers are added before the load so its SendRecordCount is recorded.
        AddHandler control.SendIGridID, Sub(id, name, sql, band) events.Add(String.Join(" ", "SendIGridID", id, name, sql, band))
        AddHandler control.RClickMenu, Sub(tag, id) events.Add(String.Join(" ", "RClickMenu", tag, id))
        AddHandler control.RClickReport, Sub(filter, report) events.Add("RClickReport" & filter & report)
        AddHandler control.ApplySpecialFee, Sub(filter) events.Add("ApplySpecialFee" & filter)
        AddHandler control.SendRecordCount, Sub(count) events.Add("SendRecordCount " & count)
        form.Controls.Add(control)
        ' The form must be shown first: the screen captures and mouse positions need the view on
        ' screen.
        form.Show()
        control.InitServers()
        control.InitializeDataGridView(query)
        grid = CType(control.Controls.Find("UltraGrid1", True)(0), UltraGrid)
        ' The tests act on the DataGridView that is the grid's first child.
        view = CType(grid.Controls(0), DataGridView)
    End Sub

    ' The files this process holds open that are the database.
    Private Function DatabaseHandles() As Integer
        ' Lists the process's open descriptors that link to the database file, one output line
        ' each.
        Using find = Process.Start(New ProcessStartInfo("find", "/proc/" & Process.GetCurrentProcess().Id & "/fd -lname " & db.Path) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Return find.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
        End Using
    End Function

    ' What the window shows: the visible headers, then each row's visible cells, in display order.
    Private Function Shown() As String()
        Dim cols = view.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
        ' FormattedValue gives the text as displayed, such as currency and the short date.
        Return {String.Join("|", cols.Select(Function(c) c.HeaderText))}.Concat(
            From r In view.Rows.Cast(Of DataGridViewRow) Select String.Join("|", cols.Select(Function(c) view(c.Index, r.Index).FormattedValue))).ToArray()
    End Function

    ' Whether the view's headers on the screen stay as they are when the view is made to repaint, i.e. none shown is stale.
    Private Function HeadersOnScreenAreCurrent() As Boolean
        ' One second of message pumping lets pending paints finish before the first capture.
        Dialogs.WaitFor(Function() False, 1)
        Dim before = HeaderPixels()
        view.Refresh()
        Application.DoEvents()
        Return HeaderPixels().SequenceEqual(before)
    End Function

    Private Function HeaderPixels() As Color()
        ' Row headers plus every visible column's width, by the header row's height.
        Dim size As New Size(view.RowHeadersWidth + view.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Sum(Function(c) c.Width), view.ColumnHeadersHeight)
        Using screen As New Bitmap(size.Width, size.Height), g = Graphics.FromImage(screen)
            g.CopyFromScreen(view.PointToScreen(Point.Empty), Point.Empty, size)
            ' Pixels are read row by row: index i is column i Mod width, row i \ width.
            Return (From i In Enumerable.Range(0, size.Width * size.Height) Select screen.GetPixel(i Mod size.Width, i \ size.Width)).ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Targets the view unless told otherwise; DoEvents lets the work the handler posts run before
    ''' the test checks.
    ''' </summary>
    Private Sub Raise(ByVal method As String, ByVal e As EventArgs, Optional ByVal target As Control = Nothing)
        FormSteps.Raise(If(target, view), method, e)
        Application.DoEvents()
    End Sub

    ' A click on an item of a menu that shows (Mono's PerformClick does not tell the menu).
    Private Sub Choose(ByVal item As ToolStripItem)
        Raise("OnItemClicked", New ToolStripItemClickedEventArgs(item), item.Owner)
    End Sub

    Private Function MouseAt(ByVal row As Integer, ByVal col As Integer, ByVal click As Boolean, Optional ByVal button As MouseButtons = MouseButtons.Left) As MouseEventArgs
        Return FormSteps.MouseAt(view, row, col, click, button)
    End Function

    ''' <summary>
    ''' The row is clicked first, so it is the active row when the double-click arrives.
    ''' </summary>
    Private Sub DoubleClick(ByVal row As Integer)
        MouseAt(row, 1, True)
        Raise("OnDoubleClick", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Only KeyDown is raised; TypeText adds the KeyPress.
    ''' </summary>
    Private Sub Press(ByVal key As Keys)
        Raise("OnKeyDown", New KeyEventArgs(key))
    End Sub

    Private Sub TypeText(ByVal text As String)
        For Each c In text
            ' Letter keys share their code with the upper-case character, so 'b' gives Asc("B") =
            ' 66 = Keys.B; KeyPress then gets the character as typed.
            Press(CType(Asc(Char.ToUpper(c)), Keys))
            Raise("OnKeyPress", New KeyPressEventArgs(c))
        Next
    End Sub

    Private Function Column(ByVal key As String) As Integer
        Return view.Columns(key).Index
    End Function

    ' A right click on the column's header opens the grid's filter list; the value is chosen there.
    Private Sub FilterBy(ByVal key As String, ByVal value As String)
        ' The right click lets the view prepare its header filter list; the menu is then shown at
        ' the header's spot, and the item whose text is the value is chosen.
        MouseAt(-1, Column(key), True, MouseButtons.Right)
        Dim menu = view.ContextMenuStrip
        menu.Show(view, MouseAt(-1, Column(key), False).Location)
        Choose(menu.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = value))
        menu.Close()
    End Sub

    Private Function OpenMenu() As ToolStripItem()
        ' Closing first makes every call open the menu afresh, and DoEvents runs its opening
        ' handlers, so the items reflect the current database and selection.
        grid.ContextMenuStrip.Close()
        grid.ContextMenuStrip.Show(grid, New Point(20, 40))
        Application.DoEvents()
        Return grid.ContextMenuStrip.Items.Cast(Of ToolStripItem).ToArray()
    End Function

    Private Sub MenuClick(ByVal tag As String)
        ' Each click reopens the menu, so an item is found by tag in its current state.
        Choose(OpenMenu().First(Function(i) CStr(i.Tag) = tag))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dialogs goes first, so a failed form action is thrown before the form and control are
        ' disposed.
        dialogs.Dispose()
        form.Dispose()
    End Sub
End Class
