''' <summary>
''' Colour helpers for the instrument controls.
''' </summary>
Friend Module GraphicsUtils
    ''' <summary>
    ''' Multiplies each colour channel by scale and keeps alpha, so 0.25 gives a colour a quarter
    ''' as bright.
    ''' </summary>
    Public Function ScaleColor(ByVal c As Color, ByVal scale As Single) As Color
        Return Color.FromArgb(c.A, CInt(c.R * scale), CInt(c.G * scale), CInt(c.B * scale))
    End Function
End Module
