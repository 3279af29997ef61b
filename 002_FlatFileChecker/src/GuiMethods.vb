''' <summary>
''' Module holding a helper that clips a control to a rounded-rectangle shape.
''' </summary>
Module GuiMethods
    Friend Sub RoundControl(ByVal control As Control)
        control.Region = Region.FromHrgn(NativeMethods.CreateRoundRectRgn(0, 0, control.Width, control.Height, 15, 15))
    End Sub
End Module
