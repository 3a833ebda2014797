' Defines SandDock renderers that reuse the library's Office2003Renderer painting with a fixed
' palette set in each constructor. DivElements.GetRenderer creates them by scheme. Each one also
' replaces title bar text drawing, so captions use one stored color and a fixed offset instead of
' the base class drawing.
Imports TD.SandDock.Rendering

Public Class SandDockHelper

End Class
''' <summary>
''' Renderer chosen by GetRenderer for the Black scheme.
''' </summary>
Public Class SandDock2007BlackRenderer
    Inherits Office2003Renderer
    ''' <summary>
    ''' Set in the constructor and read only by DrawTitleBarText. The Empty default is never used
    ''' for drawing.
    ''' </summary>
    Private mFontColor As Color = Color.Empty
    Public Sub New()
        ' Alpha 255 makes every color below fully opaque.
        Dim a As Integer = 255
        Me.ActiveDocumentBorderColor = Color.FromArgb(a, 137, 135, 133)
        Me.ActiveDocumentHighlightColor = Color.FromArgb(a, 255, 213, 77)
        Me.ActiveDocumentShadowColor = Color.FromArgb(a, 137, 135, 133)
        Me.ActiveTitleBarColor1 = Color.FromArgb(a, 210, 213, 218)
        Me.ActiveTitleBarColor2 = Color.FromArgb(a, 138, 146, 156)
        Me.DocumentStripBackgroundColor1 = Color.FromArgb(a, 221, 224, 227)
        Me.DocumentStripBackgroundColor2 = Color.FromArgb(a, 221, 224, 227)
        Me.GripperColor = Color.FromArgb(a, 77, 77, 77)
        Me.HighlightBackgroundColor1 = Color.FromArgb(a, 255, 236, 166)
        Me.HighlightBackgroundColor2 = Color.FromArgb(a, 255, 213, 103)
        Me.HighlightBorderColor = Color.FromArgb(a, 155, 163, 167)
        Me.InactiveDocumentBorderColor = Color.FromArgb(a, 137, 135, 133)
        Me.InactiveDocumentHighlightColor = Color.FromArgb(a, 255, 255, 255)
        Me.InactiveDocumentShadowColor = Color.FromArgb(a, 255, 255, 255)
        Me.InactiveTitleBarColor1 = Color.FromArgb(a, 210, 213, 218)
        Me.InactiveTitleBarColor2 = Color.FromArgb(a, 138, 146, 156)
        Me.LayoutBackgroundColor1 = Color.FromArgb(a, 83, 83, 83)
        Me.LayoutBackgroundColor2 = Color.FromArgb(a, 83, 83, 83)
        Me.WidgetColor = Color.FromArgb(a, 70, 70, 70)
        ' Same value as WidgetColor, so caption text and widgets share one color.
        mFontColor = Color.FromArgb(a, 70, 70, 70)
    End Sub
    ''' <summary>
    ''' Draws the text at 4 pixels right and 6 down from the bar's top-left. focused is ignored, so
    ''' active and inactive captions look the same, and text that is wider than bounds is not
    ''' clipped or trimmed here.
    ''' </summary>
    Protected Overrides Sub DrawTitleBarText(ByVal graphics As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal focused As Boolean, ByVal text As String, ByVal font As System.Drawing.Font)
        Using brush As New SolidBrush(Me.mFontColor)
            graphics.DrawString(text, font, brush, bounds.Left + 4, bounds.Top + 6)
        End Using
    End Sub
End Class
''' <summary>
''' Renderer chosen by GetRenderer for the Blue scheme. It has the same structure as the Black one
''' but a different palette.
''' </summary>
Public Class SandDock2007BlueRenderer
    Inherits Office2003Renderer
    Private mFontColor As Color = Color.Empty


    Public Sub New()
        Dim a As Integer = 255

        Me.ActiveDocumentBorderColor = Color.FromArgb(a, 59, 97, 156)
        Me.ActiveDocumentHighlightColor = Color.FromArgb(a, 255, 255, 255)
        Me.ActiveDocumentShadowColor = Color.FromArgb(a, 255, 255, 255)
        Me.ActiveTitleBarColor1 = Color.FromArgb(a, 255, 211, 142)
        Me.ActiveTitleBarColor2 = Color.FromArgb(a, 254, 145, 78)
        Me.DocumentStripBackgroundColor1 = Color.FromArgb(a, 196, 218, 250)
        Me.DocumentStripBackgroundColor2 = Color.FromArgb(a, 255, 255, 255)
        Me.GripperColor = Color.FromArgb(a, 39, 65, 118)
        Me.HighlightBackgroundColor1 = Color.FromArgb(a, 255, 244, 204)
        Me.HighlightBackgroundColor2 = Color.FromArgb(a, 255, 211, 142)
        Me.HighlightBorderColor = Color.FromArgb(a, 0, 0, 128)
        Me.InactiveDocumentBorderColor = Color.FromArgb(a, 0, 53, 154)
        Me.InactiveDocumentHighlightColor = Color.FromArgb(a, 255, 255, 255)
        Me.InactiveDocumentShadowColor = Color.FromArgb(a, 117, 166, 241)
        Me.InactiveTitleBarColor1 = Color.FromArgb(a, 221, 236, 254)
        Me.InactiveTitleBarColor2 = Color.FromArgb(a, 129, 169, 226)
        Me.LayoutBackgroundColor1 = Color.FromArgb(a, 158, 190, 245)
        Me.LayoutBackgroundColor2 = Color.FromArgb(a, 195, 218, 249)
        Me.WidgetColor = Color.FromArgb(a, 0, 0, 0)
        mFontColor = Color.FromArgb(a, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Identical to the Black renderer's override, so changing the text offset means editing both
    ''' classes.
    ''' </summary>
    Protected Overrides Sub DrawTitleBarText(ByVal graphics As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal focused As Boolean, ByVal text As String, ByVal font As System.Drawing.Font)
        Using brush As New SolidBrush(Me.mFontColor)
            graphics.DrawString(text, font, brush, bounds.Left + 4, bounds.Top + 6)
        End Using
    End Sub
End Class
