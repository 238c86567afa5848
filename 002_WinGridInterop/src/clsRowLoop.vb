''' <summary>
''' Walks grid rows from a starting row and raises RowFound for each one; a handler stops the walk
''' by setting Cancel, and EndOfRows follows a walk that was never cancelled.
''' </summary>
Public Class clsRowLoop
    ''' <summary>
    ''' Shared events reach the handlers of every instance, so listeners must check SentFrom to tell
    ''' their own walks apart.
    ''' </summary>
    Public Shared Event EndOfRows(ByVal StartingRow As Infragistics.Win.UltraWinGrid.UltraGridRow, ByRef EventData As Object)
    Public Shared Event RowFound(ByVal Row As Infragistics.Win.UltraWinGrid.UltraGridRow, ByRef EventData As Object, ByRef Cancel As Boolean, ByVal SentFrom As String)

    Public Sub LoopThroughRows(ByVal grid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal StartingRow As Infragistics.Win.UltraWinGrid.UltraGridRow, ByVal SentFrom As String, Optional ByVal IncludeChildren As Boolean = True, Optional ByVal SpanBands As Boolean = True, Optional ByVal IgnoreHidden As Boolean = False, Optional ByVal IgnoreChildrenIfCollapsed As Boolean = False, Optional ByVal EventData As Object = Nothing)
        On Error GoTo ErrHand

        If grid Is Nothing Then Exit Sub

        Dim TempStartingRow As Infragistics.Win.UltraWinGrid.UltraGridRow

        ' With no starting row, the walk begins at the grid's first row.
        If StartingRow Is Nothing Then
            TempStartingRow = grid.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.First)
        Else
            TempStartingRow = StartingRow
        End If

        Err.Clear()
        ' IterateRows returns True only when a handler cancelled, so EndOfRows is raised only when
        ' the walk finished with no cancel.
        If Not IterateRows(TempStartingRow, IgnoreHidden, IncludeChildren, SpanBands, IgnoreChildrenIfCollapsed, EventData, SentFrom) Then
            RaiseEvent EndOfRows(TempStartingRow, EventData)
        End If
        Exit Sub



ErrHand:
        ' Errors end the walk silently, without raising EndOfRows.
        Err.Clear()
    End Sub

    Private Function IterateRows(ByVal Row As Infragistics.Win.UltraWinGrid.UltraGridRow, ByVal IgnoreHidden As Boolean, ByVal GetChildren As Boolean, _
    ByVal SpanBands As Boolean, ByVal IgnoreChildrenIfCollapsed As Boolean, ByVal EventData As Object, ByVal SentFrom As String) As Boolean
        Dim Cancel As Boolean
        On Error Resume Next
        Dim tmpRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        tmpRow = Row
        ' A grid with no rows has nothing to walk.
        If tmpRow Is Nothing Then Exit Function
        Do
            ' When IgnoreHidden is set, hidden rows are skipped together with their children.
            If Not (IgnoreHidden And tmpRow.Hidden) Then
                RaiseEvent RowFound(tmpRow, EventData, Cancel, SentFrom)
                If Cancel Then
                    IterateRows = Cancel
                    Exit Function
                End If
                If tmpRow.HasChild() And GetChildren Then
                    If IgnoreChildrenIfCollapsed And Not tmpRow.Expanded Then GoTo NoChildren

                    ' Children are walked recursively, always spanning bands, and a cancel inside
                    ' them also ends this level.
                    IterateRows = IterateRows(tmpRow.GetChild(Infragistics.Win.UltraWinGrid.ChildRow.First), IgnoreHidden, GetChildren, True, IgnoreChildrenIfCollapsed, EventData, SentFrom)
                    If IterateRows Then Exit Function
                End If
            End If
NoChildren:
            ' The walk stops at the last sibling; SpanBands decides whether siblings in other
            ' bands count.
            If Not tmpRow.HasNextSibling(SpanBands) Then Exit Function
            ' An error a RowFound handler left is cleared, so only a failed step is seen below.
            Err.Clear()
            tmpRow = tmpRow.GetSibling(Infragistics.Win.UltraWinGrid.SiblingRow.Next, SpanBands)
            ' A failed step to the next sibling ends the walk as if it had finished.
            If Err.Number <> 0 Then
                Err.Clear()
                Exit Function
            End If
        Loop
    End Function

End Class
