' Stands in for System.Data.SqlClient.SqlParameter: a named value bound to the SQLite statement.
Namespace Global.System.Data.SqlClient
    Public Class SqlParameter
        Friend ReadOnly ParameterName As String
        Public Property Value As Object

        Public Sub New(ByVal parameterName As String, ByVal dbType As SqlDbType, ByVal size As Integer, ByVal sourceColumn As String)
            Me.ParameterName = parameterName
        End Sub
    End Class
End Namespace
