' Stands in for System.Data.SqlClient.SqlConnection: opens the SQLite file named by the connection string's Data Source.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient
    Public Class SqlConnection
        Public Property ConnectionString As String = ""
        Friend Db As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Db Is Nothing, ConnectionState.Closed, Db.State)
            End Get
        End Property

        Public Sub Open()
            Dim keys As New Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            ' Data Source is taken as a SQLite file path; SqlClient takes it as a server name.
            Db = New SqliteConnection("Data Source=" & keys("Data Source").ToString)
            Db.Open()
        End Sub

        Public Sub Dispose()
            If Db IsNot Nothing Then Db.Dispose()
            Db = Nothing
        End Sub

        Public Function GetSchema(ByVal collectionName As String, ByVal restrictionValues As String()) As DataTable
            Return Db.GetSchema(collectionName, restrictionValues)
        End Function
    End Class
End Namespace
