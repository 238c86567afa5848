' Example host for part 002 (WinGridInterop): a form that hosts InteropUserControl docked, as the COM
' host program does. Arguments Name=Value set the control's pass* properties (ConnectionString,
' GridName, NameMenu, ColumnID, FilesPath, GridCaption, CurrentSQL, UserName); ConnectSYS is stored
' where clsSYSServer reads it and Query is the grid's SQL. Every event the control raises is written
' to standard output.
Imports WinGridInterop

Module Program
    <STAThread()>
    Sub Main(ByVal args() As String)
        Dim settings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each arg As String In args
            Dim i As Integer = arg.IndexOf("="c)
            If i > 0 Then settings(arg.Substring(0, i)) = arg.Substring(i + 1)
        Next
        Dim form As New Form With {.Text = "GridHost", .Size = New Size(900, 600)}
        Dim grid As New InteropUserControl With {.Dock = DockStyle.Fill}
        form.Controls.Add(grid)
        AddHandler grid.SendIGridID, Sub(id, name, query, band) Report("SendIGridID", id, name, query, band)
        AddHandler grid.RClickMenu, Sub(tag, id) Report("RClickMenu", tag, id)
        AddHandler grid.RClickReport, Sub(filter, reportName) Report("RClickReport", filter, reportName)
        AddHandler grid.ApplySpecialFee, Sub(filter) Report("ApplySpecialFee", filter)
        AddHandler grid.SendRecordCount, Sub(count) Report("SendRecordCount", count)
        AddHandler grid.Click, Sub() Report("Click")
        AddHandler grid.DblClick, Sub() Report("DblClick")
        ' A COM host hands over empty strings, never Nothing.
        For Each p As Reflection.PropertyInfo In grid.GetType().GetProperties()
            If p.Name.StartsWith("pass") AndAlso p.PropertyType Is GetType(String) AndAlso p.CanWrite Then p.SetValue(grid, "", Nothing)
        Next
        For Each pair In settings
            Select Case pair.Key.ToLower
                Case "connectsys" : SaveSetting("NFBSDataServer", "Settings", "SYSDBPath", pair.Value)
                Case "query"
                Case Else : CallByName(grid, "pass" & pair.Key, CallType.Let, pair.Value)
            End Select
        Next
        AddHandler form.Shown, Sub()
                                   grid.InitServers()
                                   grid.InitializeDataGridView(settings("Query"))
                               End Sub
        Application.Run(form)
    End Sub

    Private Sub Report(ByVal name As String, ByVal ParamArray values() As Object)
        Console.WriteLine(name & "(" & String.Join(", ", Array.ConvertAll(values, Function(v) CStr(v))) & ")")
    End Sub
End Module
