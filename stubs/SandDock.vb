' Stand-in for the SandDock docking library, which no package registry serves. It holds only what
' ZenviMex.WindowsForms.Framework uses: the Office 2003 renderer's colours, which the SandDock
' renderers set, and the title bar text step, which they override. It docks no windows.
Namespace TD.SandDock.Rendering
    Public Class Office2003Renderer
        Public Property ActiveDocumentBorderColor As Color
        Public Property ActiveDocumentHighlightColor As Color
        Public Property ActiveDocumentShadowColor As Color
        Public Property ActiveTitleBarColor1 As Color
        Public Property ActiveTitleBarColor2 As Color
        Public Property DocumentStripBackgroundColor1 As Color
        Public Property DocumentStripBackgroundColor2 As Color
        Public Property GripperColor As Color
        Public Property HighlightBackgroundColor1 As Color
        Public Property HighlightBackgroundColor2 As Color
        Public Property HighlightBorderColor As Color
        Public Property InactiveDocumentBorderColor As Color
        Public Property InactiveDocumentHighlightColor As Color
        Public Property InactiveDocumentShadowColor As Color
        Public Property InactiveTitleBarColor1 As Color
        Public Property InactiveTitleBarColor2 As Color
        Public Property LayoutBackgroundColor1 As Color
        Public Property LayoutBackgroundColor2 As Color
        Public Property WidgetColor As Color

        ''' <summary>
        ''' Draws a window's title in the control text colour at the corner of bounds.
        ''' </summary>
        Protected Overridable Sub DrawTitleBarText(ByVal graphics As Graphics, ByVal bounds As Rectangle, ByVal focused As Boolean, ByVal text As String, ByVal font As Font)
            graphics.DrawString(text, font, SystemBrushes.ControlText, bounds.Location)
        End Sub
    End Class
End Namespace
