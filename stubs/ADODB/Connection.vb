' Stands in for ADODB.Connection and ConnectionClass (COM): opens the database its connection string names through the SqlClient stand-in.
Namespace Global.ADODB
    Public Class Connection
        Public Property ConnectionString As String = ""
        Public Property ConnectionTimeout As Integer = 15
        Public Property CommandTimeout As Integer = 30
        Friend Sql As System.Data.SqlClient.SqlConnection

        Public Sub Open()
            Sql = New System.Data.SqlClient.SqlConnection(ConnectionString)
            Sql.Open()
        End Sub

        Public Sub Close()
            Sql.Dispose()
        End Sub
    End Class

    Public Class ConnectionClass
        Inherits Connection
    End Class
End Namespace
