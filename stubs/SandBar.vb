' Stand-in for the SandBar toolbar library, which no package registry serves. It holds only what
' ZenviMex.WindowsForms.Framework uses: the Office 2007 colour schemes and the renderer that takes
' one. It draws no toolbars or menus.
Namespace TD.SandBar
    Public Enum Office2007ColorScheme
        Blue
        Black
        Silver
    End Enum

    Public Class Office2007Renderer
        Public Property ColorScheme As Office2007ColorScheme
    End Class
End Namespace
