' Example host for part 001 (clsReportInterface): it does what the COM host program does and no more.
' Each argument Name=Value sets that property of ComTest (in Parameters, "|" stands for the Chr(255)
' that the host puts between Name=Value pairs); then it runs Execute_Report and keeps the message loop
' going while a form that the run opened (the preview window, the confirmation) is still open.
Module Program
    <STAThread()>
    Sub Main(ByVal args() As String)
        Dim report As New clsReportInterface.ComTest
        ' A COM host hands over empty strings, never Nothing.
        For Each p As Reflection.PropertyInfo In report.GetType().GetProperties()
            If p.PropertyType Is GetType(String) AndAlso p.CanWrite Then p.SetValue(report, "", Nothing)
        Next
        For Each arg As String In args
            Dim i As Integer = arg.IndexOf("="c)
            If i <= 0 Then Continue For
            Dim value As String = arg.Substring(i + 1)
            If arg.Substring(0, i) = "Parameters" Then value = value.Replace("|", Chr(255))
            CallByName(report, arg.Substring(0, i), CallType.Let, value)
        Next
        report.Execute_Report()
        Do While Application.OpenForms.Count > 0
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Console.WriteLine("ConfirmationResult=" & report.ConfirmationResult)
    End Sub
End Module
