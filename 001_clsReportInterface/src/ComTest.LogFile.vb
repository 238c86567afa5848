Partial Public Class ComTest

    ''' <summary>
    ''' Makes sure the user's folder %APPDATA%\CompanyName\AssemblyName\UserID\ exists, and hands
    ''' the host's DebugFile to this run, so Debug_to_Log writes where the host asked.
    ''' </summary>
    Private Sub Check_Log_File(ByVal Report_Info As Report_Stuff)
        System.IO.Directory.CreateDirectory(Environ("APPDATA") & "\" & My.Application.Info.CompanyName & _
                          "\" & My.Application.Info.AssemblyName & "\" & Report_Info.UserID & "\")
        Report_Info.DebugFile = DebugFile
    End Sub

End Class
