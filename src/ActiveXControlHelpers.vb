''' <summary>
''' Helpers for the ActiveX side of InteropBrowser: OLE colour conversion for the host, and the
''' focus wiring that lets the control raise Leave, Validating and Validated when focus leaves it.
''' </summary>
Friend Module ActiveXControlHelpers

    ''' <summary>
    ''' An OLE colour is 0x00BBGGRR.
    ''' </summary>
    Friend Function GetOleColorFromColor(ByVal color As Color) As Integer
        Return ColorTranslator.ToOle(color)
    End Function

    Friend Function GetColorFromOleColor(ByVal oleColor As Integer) As Color
        Return ColorTranslator.FromOle(oleColor)
    End Function

    ''' <summary>
    ''' Wires the handler to the LostFocus of the control and of every control inside it.
    ''' </summary>
    Friend Sub WireUpHandlers(ByVal ctl As Control, ByVal handler As EventHandler)
        AddHandler ctl.LostFocus, handler
        For Each child As Control In ctl.Controls
            WireUpHandlers(child, handler)
        Next
    End Sub

    ''' <summary>
    ''' Runs the control's own validation sequence, which does nothing while focus is still inside.
    ''' </summary>
    Friend Sub HandleFocus(ByVal ctl As InteropBrowser)
        ctl.ValidationHandler(ctl, EventArgs.Empty)
    End Sub

End Module
