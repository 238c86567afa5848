Imports Mono.Data.Sqlite

''' <summary>
''' Test helper: a new database file made from database/schema.sql, seeded and read with plain SQL
''' (values bound to ? marks; dates as ISO text, bits as 0/1, as schema.sql says).
''' </summary>
Public Class TestDb
    Public ReadOnly Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "test-" & Guid.NewGuid().ToString("N") & ".db")

    Public Sub New()
        Exec(IO.File.ReadAllText(Checkout("database/schema.sql")))
    End Sub

    ''' <summary>The connection string a host hands to part 001.</summary>
    Public ReadOnly Property ConnectionString As String
        Get
            Return "Data Source=" & Path & ";Initial Catalog=test;User ID=tester;Password=pw"
        End Get
    End Property

    ''' <summary>The ADO connection string part 002 opens.</summary>
    Public ReadOnly Property AdoConnectionString As String
        Get
            Return "Provider=SQLOLEDB;Data Source=" & Path & ";Initial Catalog=test"
        End Get
    End Property

    Public Sub Exec(ByVal sql As String, ByVal ParamArray values() As Object)
        Using conn As New SqliteConnection("Data Source=" & Path), cmd As New SqliteCommand(sql, conn)
            conn.Open()
            For Each value As Object In values
                cmd.Parameters.Add(New SqliteParameter With {.Value = value})
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Table(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Using conn As New SqliteConnection("Data Source=" & Path), cmd As New SqliteCommand(sql, conn)
            conn.Open()
            For Each value As Object In values
                cmd.Parameters.Add(New SqliteParameter With {.Value = value})
            Next
            Dim result As New DataTable
            result.Load(cmd.ExecuteReader())
            Return result
        End Using
    End Function

    ''' <summary>A file of the checkout, found from the test assembly's folder upwards.</summary>
    Public Shared Function Checkout(ByVal relative As String) As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.File.Exists(IO.Path.Combine(folder, relative))
            folder = IO.Path.GetDirectoryName(folder.TrimEnd("/"c))
        Loop
        Return IO.Path.Combine(folder, relative)
    End Function
End Class
