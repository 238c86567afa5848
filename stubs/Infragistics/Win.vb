' Stands in for Infragistics.Win: appearances, UI elements and the shared enums of the grid.
Namespace Infragistics.Win

    Public Enum DefaultableBoolean
        [Default]
        [True]
        [False]
    End Enum

    Public Enum UIElementBorderStyle
        Solid
        Dotted
    End Enum

    Public Enum GradientStyle
        Vertical
        Horizontal
    End Enum

    Public Enum GradientAlignment
        Element
    End Enum

    Public Enum TextTrimming
        EllipsisCharacter
    End Enum

    Public Enum HeaderStyle
        WindowsXPCommand
    End Enum

    Public Class FontData
        Public Property SizeInPoints As Single
    End Class

    Public Class Appearance
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property BorderColor As Color
        Public Property ForeColor As Color
        Public Property BackGradientStyle As GradientStyle
        Public Property BackGradientAlignment As GradientAlignment
        Public Property TextTrimming As TextTrimming
        Public Property TextHAlignAsString As String
        Public ReadOnly Property FontData As New FontData
    End Class

    Public Class UIElement
        Private ReadOnly context As Object

        Protected Sub New(context As Object)
            Me.context = context
        End Sub

        ''' <summary>
        ''' This stub checks only this element's own context and returns Nothing otherwise, unlike
        ''' Infragistics, whose GetContext also looks through the element's parent elements for a
        ''' context of that type.
        ''' </summary>
        Public Function GetContext(type As Type) As Object
            Return If(type.IsInstanceOfType(context), context, Nothing)
        End Function
    End Class

    Public Class UIElementEventArgs
        Inherits EventArgs
        Public ReadOnly Property Element As UIElement

        Public Sub New(element As UIElement)
            Me.Element = element
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinMaskedEdit
    Public Enum MaskMode
        IncludeLiteralsWithPadding
    End Enum
End Namespace
