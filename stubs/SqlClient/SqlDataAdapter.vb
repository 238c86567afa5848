' Stands in for System.Data.SqlClient.SqlDataAdapter: copies the rows of the select command into a DataSet table, typed as SQL Server returns them.
Imports System.Text.RegularExpressions

Namespace Global.System.Data.SqlClient
    Public Class SqlDataAdapter
        Public Property SelectCommand As SqlCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As SqlConnection)
            SelectCommand = New SqlCommand(selectCommandText, selectConnection)
        End Sub

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Return Fill(dataSet, "Table")
        End Function

        ' SQLite marks a column taken from a nested join as Name:1; a repeated column name gets a number, as SqlDataAdapter does.
        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Dim table = If(dataSet.Tables.Contains(srcTable), dataSet.Tables(srcTable), dataSet.Tables.Add(srcTable))
            Dim rows As New List(Of Object())
            Dim names As New List(Of String)
            Using c = SelectCommand.Prepare(), r = c.ExecuteReader()
                While r.Read()
                    Dim values(r.FieldCount - 1) As Object
                    r.GetValues(values)
                    rows.Add(values)
                End While
                For i = 0 To r.FieldCount - 1
                    Dim given = Regex.Replace(r.GetName(i), ":\d+$", ""), name = given, n = 0
                    Do While names.Contains(name)
                        n += 1
                        name = given & n
                    Loop
                    names.Add(name)
                    If Not table.Columns.Contains(name) Then table.Columns.Add(name, ColumnType(r.GetFieldType(i), rows, i))
                Next
            End Using
            For Each values In rows
                Dim row = table.NewRow()
                For i = 0 To names.Count - 1
                    row(names(i)) = values(i)
                Next
                table.Rows.Add(row)
            Next
            Return rows.Count
        End Function

        Public Sub Dispose()
        End Sub

        ' SQLite gives whole numbers as Long and other numbers as Double; SQL Server's int and money/decimal come back as Integer and Decimal.
        Private Shared Function ColumnType(ByVal declared As Type, ByVal rows As List(Of Object()), ByVal i As Integer) As Type
            Dim found As Type = Nothing
            For Each values In rows
                Dim t = values(i).GetType()
                If t IsNot GetType(DBNull) AndAlso (found Is Nothing OrElse t Is GetType(String) OrElse t Is GetType(Double) AndAlso found IsNot GetType(String)) Then found = t
            Next
            If found Is Nothing Then found = declared
            If found Is GetType(Long) Then Return GetType(Integer)
            If found Is GetType(Double) Then Return GetType(Decimal)
            Return found
        End Function
    End Class
End Namespace
