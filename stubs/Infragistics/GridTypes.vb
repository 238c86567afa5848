' Stands in for the enums, event arguments and settings objects of Infragistics.Win.UltraWinGrid.
Namespace Infragistics.Win.UltraWinGrid

    ''' <summary>
    ''' These enums hold only the members listed; the library's enums have more, for example
    ''' CellClickAction also has Default and Edit.
    ''' </summary>
    Public Enum CellClickAction
        CellSelect
        RowSelect
    End Enum

    Public Enum HeaderClickAction
        SortMulti
    End Enum

    Public Enum ScrollBounds
        ScrollToFill
    End Enum

    Public Enum ScrollStyle
        Immediate
    End Enum

    Public Enum ViewStyleBand
        OutlookGroupBy
    End Enum

    Public Enum UpdateMode
        OnCellChangeOrLostFocus
    End Enum

    Public Enum AllowAddNew
        Yes
    End Enum

    Public Enum ColumnAutoSizeMode
        VisibleRows
    End Enum

    Public Enum ColumnSizingArea
        EntireColumn
    End Enum

    Public Enum AutoFitStyle
        None
    End Enum

    Public Enum PropertyCategories
        All
    End Enum

    Public Enum TipStyle
        Hide
    End Enum

    Public Enum ShowExpansionIndicator
        CheckOnExpand
    End Enum

    Public Enum RowFilterMode
        AllRowsInBand
    End Enum

    Public Enum FilterComparisonType
        [Default]
    End Enum

    Public Enum FilterOperandStyle
        Combo
    End Enum

    Public Enum AllowColSizing
        Free
    End Enum

    Public Enum SelectType
        Extended
    End Enum

    Public Enum ChildRow
        First = 0
        Last = 1
    End Enum

    Public Enum SiblingRow
        First
        [Next]
    End Enum

    Public Class InitializeLayoutEventArgs
        Inherits EventArgs
        Public ReadOnly Property Layout As UltraGridLayout

        Public Sub New(layout As UltraGridLayout)
            Me.Layout = layout
        End Sub
    End Class

    Public Class AfterColPosChangedEventArgs
        Inherits EventArgs
    End Class

    Public Class AfterRowFilterChangedEventArgs
        Inherits EventArgs
    End Class

    Public Class BeforeRowFilterChangedEventArgs
        Inherits EventArgs
    End Class

    Public Class BandEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Carries no data here; the library's version exposes the double-clicked row.
    ''' </summary>
    Public Class DoubleClickRowEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Carries no data here; the library's version exposes the double-clicked cell.
    ''' </summary>
    Public Class DoubleClickCellEventArgs
        Inherits EventArgs
    End Class

    Public Class ColScrollRegionEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Carries no data here and cannot cancel; the library's version lists the rows and lets a
    ''' handler cancel the deletion or suppress its prompt.
    ''' </summary>
    Public Class BeforeRowsDeletedEventArgs
        Inherits EventArgs
    End Class

    Public Class CellUIElement
        Inherits UIElement

        Friend Sub New(cell As UltraGridCell)
            MyBase.New(cell)
        End Sub
    End Class

    Public Class GroupByBox
        Public Property Appearance As New Appearance
        Public Property BandLabelAppearance As New Appearance
        Public Property PromptAppearance As New Appearance
        Public Property BorderStyle As UIElementBorderStyle
        Public Property Hidden As Boolean
    End Class

    Public Class UltraGridOverride
        Public Property ActiveCellAppearance As New Appearance
        Public Property ActiveRowAppearance As New Appearance
        Public Property CardAreaAppearance As New Appearance
        Public Property CellAppearance As New Appearance
        Public Property FilterCellAppearance As New Appearance
        Public Property FilterCellAppearanceActive As New Appearance
        Public Property FilterClearButtonAppearance As New Appearance
        Public Property FilterOperatorAppearance As New Appearance
        Public Property FilterRowAppearance As New Appearance
        Public Property FilterRowAppearanceActive As New Appearance
        Public Property FilterRowPromptAppearance As New Appearance
        Public Property FilterRowSelectorAppearance As New Appearance
        Public Property GroupByRowAppearance As New Appearance
        Public Property GroupByColumnHeaderAppearance As New Appearance
        Public Property HeaderAppearance As New Appearance
        Public Property RowAppearance As New Appearance
        Public Property RowAlternateAppearance As New Appearance
        Public Property TemplateAddRowAppearance As New Appearance
        Public Property BorderStyleCell As UIElementBorderStyle
        Public Property BorderStyleRow As UIElementBorderStyle
        Public Property CellClickAction As CellClickAction
        Public Property CellPadding As Integer
        Public Property HeaderClickAction As HeaderClickAction
        Public Property HeaderStyle As HeaderStyle
        Public Property RowSelectors As DefaultableBoolean
        Public Property WrapHeaderText As DefaultableBoolean
        Public Property AllowAddNew As AllowAddNew
        Public Property AllowDelete As DefaultableBoolean
        Public Property AllowUpdate As DefaultableBoolean
        Public Property ColumnAutoSizeMode As ColumnAutoSizeMode
        Public Property ColumnSizingArea As ColumnSizingArea
        Public Property GroupByColumnsHidden As DefaultableBoolean
        Public Property TipStyleCell As TipStyle
        Public Property ExpansionIndicator As ShowExpansionIndicator
        Public Property AllowRowFiltering As DefaultableBoolean
        Public Property RowFilterMode As RowFilterMode
        Public Property FilterComparisonType As FilterComparisonType
        Public Property FilterOperandStyle As FilterOperandStyle
        Public Property AllowColSizing As AllowColSizing
        Public Property SelectTypeRow As SelectType
    End Class

End Namespace
