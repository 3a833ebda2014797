' Configures a TD.SandDock Office2003Renderer with a fixed colour scheme and draws title bar text
' in its own colour. The constructor assigns every colour once, all fully opaque, and the base
' renderer paints with them. Only title bar text drawing is overridden.
Imports System.Drawing.Drawing2D
Imports TD.SandDock
Imports TD.SandDock.Rendering

Public Class SandDock2007SilverRenderer
    Inherits Office2003Renderer

    Private mFontColor As Color = Color.Empty
    Public Sub New()
        Dim a As Integer = 255
        MyBase.ActiveDocumentBorderColor = Color.FromArgb(a, 141, 148, 157)
        MyBase.ActiveDocumentHighlightColor = Color.FromArgb(a, 255, 213, 77)
        MyBase.ActiveDocumentShadowColor = Color.FromArgb(a, 141, 148, 157)
        ' Active and inactive title bars get the same two gradient colours, so focus does not
        ' change how the bar looks.
        MyBase.ActiveTitleBarColor1 = Color.FromArgb(a, 243, 244, 250)
        MyBase.ActiveTitleBarColor2 = Color.FromArgb(a, 173, 171, 201)
        ' Equal start and end colours give a flat fill rather than a visible gradient; the layout
        ' background below does the same.
        MyBase.DocumentStripBackgroundColor1 = Color.FromArgb(a, 213, 219, 231)
        MyBase.DocumentStripBackgroundColor2 = Color.FromArgb(a, 213, 219, 231)
        MyBase.GripperColor = Color.FromArgb(a, 112, 118, 126)
        MyBase.HighlightBackgroundColor1 = Color.FromArgb(a, 255, 235, 166)
        MyBase.HighlightBackgroundColor2 = Color.FromArgb(a, 255, 213, 103)
        MyBase.HighlightBorderColor = Color.FromArgb(a, 155, 163, 167)
        MyBase.InactiveDocumentBorderColor = Color.FromArgb(a, 141, 148, 157)
        MyBase.InactiveDocumentHighlightColor = Color.FromArgb(a, 255, 255, 255)
        MyBase.InactiveDocumentShadowColor = Color.FromArgb(a, 246, 244, 249)
        MyBase.InactiveTitleBarColor1 = Color.FromArgb(a, 243, 244, 250)
        MyBase.InactiveTitleBarColor2 = Color.FromArgb(a, 173, 171, 201)
        MyBase.LayoutBackgroundColor1 = Color.FromArgb(a, 208, 212, 221)
        MyBase.LayoutBackgroundColor2 = Color.FromArgb(a, 208, 212, 221)
        MyBase.WidgetColor = Color.FromArgb(a, 56, 63, 70)
        ' Title bar text uses the same colour as WidgetColor.
        mFontColor = Color.FromArgb(a, 56, 63, 70)

    End Sub
    Protected Overrides Sub DrawTitleBarText(ByVal graphics As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal focused As Boolean, ByVal text As String, ByVal font As System.Drawing.Font)
        Using s As New SolidBrush(Me.mFontColor)
            ' Text is drawn 4 pixels right of and 6 pixels below the bar's top-left corner, in one
            ' colour whether or not the bar is focused.
            graphics.DrawString(text, font, s, bounds.Left + 4, bounds.Top + 6)
        End Using
    End Sub
End Class
