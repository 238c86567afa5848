' Stands in for ADODB.Recordset and RecordsetClass (COM) and their cursor and lock enums: Open runs the statement and keeps its rows.
Namespace Global.ADODB
    Public Enum CursorTypeEnum
        adOpenUnspecified = -1
        adOpenForwardOnly = 0
        adOpenKeyset = 1
    End Enum

    Public Enum LockTypeEnum
        adLockUnspecified = -1
        adLockReadOnly = 1
        adLockOptimistic = 3
    End Enum

    Public Class Recordset
        Public Property CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly
        Public Property LockType As LockTypeEnum = LockTypeEnum.adLockReadOnly
        Friend Rows As New DataSet

        ' Unspecified keeps the earlier cursor and lock type; an action statement runs and gives no rows.
        Public Sub Open(ByVal source As String, ByVal activeConnection As Connection, Optional ByVal cursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified,
                        Optional ByVal lockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional ByVal options As Integer = -1)
            If cursorType <> CursorTypeEnum.adOpenUnspecified Then Me.CursorType = cursorType
            If lockType <> LockTypeEnum.adLockUnspecified Then Me.LockType = lockType
            Rows = New DataSet
            Call New System.Data.SqlClient.SqlDataAdapter(source, activeConnection.Sql).Fill(Rows)
        End Sub

        Public Sub Update()
        End Sub

        Public Sub Close()
            Rows = New DataSet
        End Sub
    End Class

    Public Class RecordsetClass
        Inherits Recordset
    End Class
End Namespace
