''' <summary>
''' Each instance serves one form, identified by the string given to New, and owns a clsRowLoop;
''' ProcessKeypress builds the search string and starts a row walk, and RowLoop_RowFound tests each
''' row and records a hit in m_bFound.
''' </summary>
Public Class clsExtendedMatching
    ''' <summary>
    ''' Compared with the SentFrom value of each RowFound event, so that only walks started for this
    ''' form are acted on.
    ''' </summary>
    Private FromForm As String

    Public WithEvents RowLoop As clsRowLoop

    Private Const DEFAULT_MILLISECOND_THRESHOLD As Integer = 750

    Private m_CompareMethod As CompareMethod
    Private m_curFrequency As Long
    ''' <summary>
    ''' The current search prefix; ProcessKeycode and Backspace or Escape empty it, and
    ''' ProcessKeypress replaces or extends it.
    ''' </summary>
    Private m_strStringToFind As String

    ''' <summary>
    ''' RowLoop_RowFound sets this on a match; ProcessKeypress clears it before each walk and reads
    ''' it afterwards to decide whether to wrap around.
    ''' </summary>
    Private m_bFound As Boolean

    Private m_lMillisecondThreshold As Long

    Declare Function QueryPerformanceCounter Lib "Kernel32" (ByRef perfcount As Long) As Long
    Declare Function QueryPerformanceFrequency Lib "Kernel32" (ByRef freq As Long) As Long

    Public Enum ssSearchStyle
        ssSearchStyleOutlookExpress = 0
        ssSearchStyleOutlook = 1
    End Enum
    ''' <summary>
    ''' ssSearchStyleOutlook starts every new search at the first row; ssSearchStyleOutlookExpress
    ''' starts after the active row and lets a repeated single letter step to the next row with that
    ''' letter.
    ''' </summary>
    Private m_SearchStyle As ssSearchStyle

    Public Sub Terminate()
        Finalize()
    End Sub

    Public Sub New(ByVal strForm As String)
        FromForm = strForm

        m_CompareMethod = CompareMethod.Text
        m_SearchStyle = ssSearchStyle.ssSearchStyleOutlook
        RowLoop = New clsRowLoop

        QueryPerformanceFrequency(m_curFrequency)
        ' Turns ticks per second into ticks per millisecond; for example, a frequency of
        ' 10,000,000 gives 10,000, so 8,000,000 elapsed ticks count as 800 ms.
        m_curFrequency = (m_curFrequency / 1000D)
        m_lMillisecondThreshold = DEFAULT_MILLISECOND_THRESHOLD
        'Gets the m_lMillisecondThreshold from the registry

        On Error Resume Next 'this is just insurance

        ' Resume Next is active, so a missing or non-numeric setting makes CLng fail before the
        ' assignment, and the 750 ms default stays.
        m_lMillisecondThreshold = CLng(GetSetting(Application.ProductName, "Settings", "KeyDelay", ""))
    End Sub

    Public Sub RowLoop_EndOfRows(ByVal StartingRow As Infragistics.Win.UltraWinGrid.UltraGridRow, ByRef EventData As Object) Handles RowLoop.EndOfRows
        m_bFound = False
    End Sub

    Public Sub RowLoop_RowFound(ByVal Row As Infragistics.Win.UltraWinGrid.UltraGridRow, ByRef EventData As Object, ByRef Cancel As Boolean, ByVal SentFrom As String) Handles RowLoop.RowFound
        'Selects the row whose sort column starts with the search string and colors it yellow
        Dim strValue As String

        ' clsRowLoop's events are Shared, so every instance's handler hears every walk; this check
        ' ignores walks started for other forms.
        If (FromForm <> SentFrom) Then Exit Sub

        On Error GoTo ErrHand

        ' EventData must be the search column passed by ProcessKeypress; anything else stops the
        ' walk at once.
        If IsDBNull(EventData) Then
            'if this happens cancel this recursive loop
            Cancel = True
            Exit Sub
        End If
        If TypeName(EventData) <> "UltraGridColumn" Then
            Cancel = True
            Exit Sub
        End If

        With Row.Cells.Item(EventData.Key)
            strValue = .GetText(.Column.MaskDisplayMode)
        End With
        ' Only the first Len(search) characters of the displayed text are compared; with text
        ' comparison, "ab" matches "Abbey" but not "Tab". An empty search string never matches.
        If StrComp(Left(strValue, Len(m_strStringToFind)), m_strStringToFind, m_CompareMethod) = 0 _
          And Len(m_strStringToFind) <> 0 Then
            m_bFound = True
            ' Once the row is active and painted yellow, setting Cancel ends the walk at the first
            ' match.
            Row.Band.Layout.Grid.ActiveRow = Row

            Row.Band.Layout.Grid.ActiveRow.RowSelectorAppearance.BackColor = Color.Yellow
            Row.Band.Layout.Grid.ActiveRow.Appearance.BackColor = Color.Yellow
            Row.Band.Layout.Grid.ActiveRow.Appearance.ForeColor = Color.Black
            Row.Band.Layout.Grid.DisplayLayout.Override.ActiveRowAppearance.BackColor = Color.Yellow
            Row.Band.Layout.Grid.DisplayLayout.Override.ActiveRowAppearance.ForeColor = Color.Black
            Cancel = True
        End If
        Exit Sub
ErrHand:
        ' Any error while reading or styling a row also stops the walk.
        Cancel = True
    End Sub

    ''' <summary>
    ''' Keys that move the selection or scroll clear the search, so the next keypress starts a new
    ''' one.
    ''' </summary>
    Public Sub ProcessKeycode(ByVal Keycode As Integer)
        Select Case Keycode
            Case System.Windows.Forms.Keys.Back, System.Windows.Forms.Keys.Tab, System.Windows.Forms.Keys.Escape, System.Windows.Forms.Keys.PageUp, System.Windows.Forms.Keys.PageDown, System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Down
                'this reset is due to the scrollbar probably moving around
                m_strStringToFind = ""
        End Select
    End Sub

    Public Sub ProcessKeypress(ByVal grid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal KeyAscii As Char, ByVal SentFrom As String)
        On Error Resume Next
        Dim bolIncremental As Boolean

        ' Being Static, it keeps the counter value from the previous keypress between calls; it is
        ' zero before the first keypress.
        Static lngStartTime As Decimal

        Dim tmpCol As Infragistics.Win.UltraWinGrid.UltraGridColumn
        Dim curCurrentTime As Decimal
        Dim tmpRow As Infragistics.Win.UltraWinGrid.UltraGridRow

        'Call the QueryPerformanceCounter API to get the cur timer count
        QueryPerformanceCounter(curCurrentTime)
        ' Backspace and Escape clear the search and return before the timer restarts.
        Select Case KeyAscii
            Case ChrW(System.Windows.Forms.Keys.Back), ChrW(System.Windows.Forms.Keys.Escape)
                'the search word was just cleared
                m_strStringToFind = ""
                Exit Sub
            Case Else
                'do nothing
        End Select

        ' A new search starts on the first keypress, after a pause longer than the threshold, or
        ' when the search string is empty; with the 750 ms threshold, a key pressed 800 ms after
        ' the last one begins a new search.
        If lngStartTime = 0 Or (curCurrentTime - lngStartTime) / m_curFrequency > m_lMillisecondThreshold Or m_strStringToFind = "" Then
            bolIncremental = False
        Else
            'It is an incremental keypress search
            bolIncremental = True
        End If

        'Restart the counter
        QueryPerformanceCounter(lngStartTime)
        ' When the same single letter is pressed again under ssSearchStyleOutlookExpress, the
        ' search string is kept and the walk begins at the row after the active one, wrapping to
        ' the first sibling, so it lands on the next row with that letter.
        If m_strStringToFind = CStr(KeyAscii) And m_SearchStyle = ssSearchStyle.ssSearchStyleOutlookExpress Then
            'if this is the second time in a row for the same letter the user wants to go to the next entry staring with that letter
            'If the active row is nothing set it as the first row
            If grid.ActiveRow Is Nothing Then
                tmpRow = grid.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.First)
            Else
                tmpRow = grid.ActiveRow
                'Otherwise, set the active row as the next row
                If tmpRow.HasNextSibling(False) Then
                    tmpRow = tmpRow.GetSibling(Infragistics.Win.UltraWinGrid.SiblingRow.Next)
                Else
                    tmpRow = tmpRow.GetSibling(Infragistics.Win.UltraWinGrid.SiblingRow.First)
                End If
            End If


        ElseIf bolIncremental Then
            'If it is an incremental keypress search add the keypress to the search string
            'If the active row is nothing set it as the first row
            If grid.ActiveRow Is Nothing Then
                tmpRow = grid.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.First)
            Else
                ' The active row already matches the shorter prefix, so the walk for the longer
                ' one starts there rather than at the top.
                tmpRow = grid.ActiveRow
            End If

            m_strStringToFind = m_strStringToFind & CStr(KeyAscii)
        Else
            'Otherwise, set the new search string
            'If the active row is nothing set it as the first row
            If grid.ActiveRow Is Nothing Then
                tmpRow = grid.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.First)
            ElseIf grid.ActiveRow.HasNextSibling(False) And m_SearchStyle = ssSearchStyle.ssSearchStyleOutlookExpress Then
                'Otherwise, set the active row as the next row
                tmpRow = grid.ActiveRow.GetSibling(Infragistics.Win.UltraWinGrid.SiblingRow.Next)
            Else
                'Otherwise, set the first row as the active row
                tmpRow = grid.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.First)
            End If
            m_strStringToFind = CStr(KeyAscii)
        End If

        ' Matching uses the band's first sort column, or its first column when nothing is sorted.
        If tmpRow.Band.SortedColumns.Count = 0 Then
            tmpCol = tmpRow.Band.Columns(0)
        Else
            tmpCol = tmpRow.Band.SortedColumns(0)
        End If

        m_bFound = False
        ' The walk covers siblings only, skipping hidden rows and children, and passes the column
        ' as EventData for RowFound to read.
        RowLoop.LoopThroughRows(grid, tmpRow, SentFrom, False, False, True, True, tmpCol)
        ' When a one-letter ssSearchStyleOutlookExpress search started after the active row and
        ' found nothing, it is retried from the first sibling, so it wraps around the list.
        If Len(m_strStringToFind) = 1 And m_SearchStyle = ssSearchStyle.ssSearchStyleOutlookExpress And Not m_bFound Then
            tmpRow = tmpRow.GetSibling(Infragistics.Win.UltraWinGrid.SiblingRow.First)
            RowLoop.LoopThroughRows(grid, tmpRow, SentFrom, False, False, True, True, tmpCol)
        End If
    End Sub

    Public Property CaseSensitive() As Boolean
        Get
            If m_CompareMethod = CompareMethod.Text Then
                CaseSensitive = False
            Else
                CaseSensitive = True
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                m_CompareMethod = CompareMethod.Binary
            Else
                m_CompareMethod = CompareMethod.Text
            End If
        End Set
    End Property

    Public Property Threshold() As Integer
        Get
            Threshold = m_lMillisecondThreshold
        End Get
        Set(ByVal Value As Integer)
            m_lMillisecondThreshold = Value
        End Set
    End Property

    Public Property SearchStyle() As ssSearchStyle
        Get
            SearchStyle = m_SearchStyle
        End Get
        Set(ByVal Value As ssSearchStyle)
            m_SearchStyle = Value
        End Set
    End Property
End Class
