' Stands in for System.Data.OleDb.OleDbDataAdapter (Mono has no OleDb): Fill copies an ADODB recordset's rows into a DataSet table.
Namespace Global.System.Data.OleDb
    Public Class OleDbDataAdapter
        Public Function Fill(ByVal dataSet As DataSet, ByVal adodb As Object, ByVal srcTable As String) As Integer
            Dim rows = CType(adodb, Global.ADODB.Recordset).Rows.Tables(0).Copy()
            rows.TableName = srcTable
            dataSet.Merge(rows)
            Return rows.Rows.Count
        End Function
    End Class
End Namespace
