''' <summary>
''' Focus helpers for a UserControl hosted as an ActiveX control, where the host, not a WinForms
''' form, owns focus: leaving the children runs the control's validation.
''' </summary>
Friend Module ActiveXControlHelpers

    ''' <summary>When focus has left the control and all its children, the control validates.</summary>
    Public Sub HandleFocus(ByVal ctl As UserControl)
        If Not ctl.ContainsFocus Then ctl.Validate()
    End Sub

    ''' <summary>Runs handler whenever focus leaves ctl or any control inside it.</summary>
    Public Sub WireUpHandlers(ByVal ctl As Control, ByVal handler As EventHandler)
        AddHandler ctl.LostFocus, handler
        For Each child As Control In ctl.Controls
            WireUpHandlers(child, handler)
        Next
    End Sub

End Module
