' Stands in for System.Data.SqlClient.SqlCommand: rewrites the T-SQL forms the code sends and runs the statement on SQLite.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient
    Public Class SqlCommand
        ''' <summary>
        ''' CommandType is never read: every command goes through Prepare, whereas SqlClient runs
        ''' CommandText as a procedure name when it is StoredProcedure.
        ''' </summary>
        Public Property CommandType As CommandType = CommandType.Text
        Public Property Connection As SqlConnection
        Public Property CommandText As String = ""
        ''' <summary>
        ''' This stub ignores the timeout; SqlClient stops a command that runs longer.
        ''' </summary>
        Public Property CommandTimeout As Integer = 30
        Public ReadOnly Property Parameters As New List(Of SqlParameter)

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As SqlConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Using c = Prepare()
                Return c.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' Disposing does nothing here; each Execute disposes its SQLite command itself.
        ''' </summary>
        Public Sub Dispose()
        End Sub

        ' EXEC name args runs the statement stored for the procedure in tblProcedure, binding the args to its ? marks in order.
        Friend Function Prepare() As SqliteCommand
            ' On an unopened connection Db is Nothing and this throws NullReferenceException,
            ' where SqlClient throws InvalidOperationException.
            Dim c = Connection.Db.CreateCommand()
            Dim exec = Regex.Match(CommandText, "^\s*EXEC(?:UTE)?\s+(\w+)(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If exec.Success Then
                c.CommandText = "SELECT Statement FROM tblProcedure WHERE ProcedureName = ?"
                c.Parameters.Add(New SqliteParameter With {.Value = exec.Groups(1).Value})
                Dim statement = c.ExecuteScalar()
                If statement Is Nothing Then Throw New InvalidOperationException("Could not find stored procedure '" & exec.Groups(1).Value & "'.")
                c.Parameters.Clear()
                c.CommandText = Rewrite(statement)
                For Each arg As Match In Regex.Matches(exec.Groups(2).Value, "'((?:[^']|'')*)'|\[((?:[^\]]|\]\])*)\]|([^\s,]+)")
                    c.Parameters.Add(New SqliteParameter With {.Value = If(arg.Groups(1).Success, arg.Groups(1).Value.Replace("''", "'"),
                                                                           If(arg.Groups(2).Success, arg.Groups(2).Value.Replace("]]", "]"), arg.Value))})
                Next
            Else
                c.CommandText = Rewrite(CommandText)
                For Each p In Parameters
                    c.Parameters.Add(New SqliteParameter(p.ParameterName, p.Value))
                Next
            End If
            Return c
        End Function

        ' String literals are set aside while the T-SQL forms are rewritten; a literal holding a date becomes ISO text.
        Private Shared Function Rewrite(ByVal sql As String) As String
            Dim literals As New List(Of String)
            sql = Regex.Replace(sql, "'(?:[^']|'')*'", Function(m)
                                                         literals.Add(IsoDate(m.Value))
                                                         Return ChrW(1) & (literals.Count - 1) & ChrW(1)
                                                     End Function)
            sql = Regex.Replace(sql, "\bCONVERT\s*\(\s*DATETIME\s*,\s*(\x01\d+\x01)\s*,\s*\d+\s*\)", "$1", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "\bCONVERT\s*\(\s*NVARCHAR\s*\(\s*\d+\s*\)\s*,", "(", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "\bLEN\s*\(", "length(", RegexOptions.IgnoreCase)
            sql = Substr(sql, "LEFT", ",1,", ")")
            sql = Substr(sql, "RIGHT", ",-(", "))")
            Dim top = Regex.Match(sql, "\bSELECT\s+TOP\s+(\d+)\s", RegexOptions.IgnoreCase)
            If top.Success Then sql = sql.Remove(top.Index, top.Length).Insert(top.Index, "SELECT ") & " LIMIT " & top.Groups(1).Value
            Return Regex.Replace(sql, "\x01(\d+)\x01", Function(m) literals(CInt(m.Groups(1).Value)))
        End Function

        ' name(x, n) becomes substr(x <mid> n <tail>, finding the first top-level comma and the closing parenthesis.
        Private Shared Function Substr(ByVal sql As String, ByVal name As String, ByVal mid As String, ByVal tail As String) As String
            Dim m = Regex.Match(sql, "\b" & name & "\s*\(", RegexOptions.IgnoreCase)
            Do While m.Success
                Dim depth = 0, comma = -1, i = m.Index + m.Length
                Do Until depth = 0 AndAlso sql(i) = ")"c
                    If sql(i) = "("c Then depth += 1
                    If sql(i) = ")"c Then depth -= 1
                    If sql(i) = ","c AndAlso depth = 0 AndAlso comma < 0 Then comma = i
                    i += 1
                Loop
                sql = sql.Substring(0, m.Index) & "substr(" & sql.Substring(m.Index + m.Length, comma - m.Index - m.Length) & mid &
                      sql.Substring(comma + 1, i - comma - 1) & tail & sql.Substring(i + 1)
                m = Regex.Match(sql, "\b" & name & "\s*\(", RegexOptions.IgnoreCase)
            Loop
            Return sql
        End Function

        Private Shared ReadOnly DateForms As String() = {"M/d/yyyy", "M/d/yyyy H:mm:ss", "M/d/yyyy h:mm:ss tt", "yyyy-MM-dd H:mm:ss", "yyyy-MM-dd h:mm:ss tt"}

        Private Shared Function IsoDate(ByVal literal As String) As String
            Dim d As Date
            If Not Date.TryParseExact(literal.Trim("'"c), DateForms, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return literal
            Return "'" & d.ToString(If(literal.Contains(":"), "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd"), CultureInfo.InvariantCulture) & "'"
        End Function
    End Class
End Namespace
