Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Module ModCrystal
    ''' <summary>
    ''' Gives every table the same ConnectionInfo and tests it; on success, a dotted location keeps
    ''' only its last part, so 'db.dbo.Orders' becomes 'Orders'. The first failing table returns
    ''' False, and tables before it keep their new logon.
    ''' </summary>
    Public Function ApplyLogon(ByVal cr As ReportDocument, _
        ByVal ci As ConnectionInfo) As Boolean

        ' apply separate info to each table in class
        For Each t As Table In cr.Database.Tables
            Dim tLogon As TableLogOnInfo
            tLogon = t.LogOnInfo
            tLogon.ConnectionInfo = ci
            t.ApplyLogOnInfo(tLogon)

            If t.TestConnectivity Then
                If t.Location.IndexOf(".") > 0 Then
                    t.Location = _
                        t.Location.Substring(t.Location.LastIndexOf(".") + 1)
                Else
                    t.Location = t.Location
                End If
            Else
                ' early out
                Return False
            End If
        Next t

        ' done successfully
        Return True

    End Function


    ''' <summary>
    ''' Logs on the main report and then each subreport, opened by name, with one set of
    ''' credentials; it returns False at the first report whose tables fail the connectivity test.
    ''' </summary>
    Public Function Logon(ByVal cr As ReportDocument, _
        ByVal server As String, ByVal db As String, _
        ByVal id As String, ByVal pass As String) As Boolean

        ' main logon (cryptic)
        Dim ci As New ConnectionInfo
        ci.ServerName = server
        ci.DatabaseName = db
        ci.UserID = id
        ci.Password = pass
        If Not ApplyLogon(cr, ci) Then Return False

        ' subreport logons (insidious)
        For Each o As ReportObject In cr.ReportDefinition.ReportObjects
            If o.Kind = ReportObjectKind.SubreportObject Then
                Dim so As SubreportObject = o
                If Not ApplyLogon(cr.OpenSubreport(so.SubreportName), ci) _
                    Then Return False
            End If
        Next o

        ' complete
        Return True

    End Function
End Module
