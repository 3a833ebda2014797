Imports System.Drawing.Drawing2D

''' <summary>
''' Colours of the Vista-style controls, and the painter of VistaButton.
''' </summary>
Friend Module VistaColors
    ''' <summary>
    ''' Transparent, so a button on a VistaGradientPanel shows the panel's gradient.
    ''' </summary>
    Public ReadOnly PanelBackColor As Color = Color.Transparent
    Public ReadOnly HeadlineForeColor As Color = Color.FromArgb(0, 51, 153)
    Public ReadOnly LineColor As Color = Color.FromArgb(182, 188, 204)

    Public ReadOnly PanelBlueColor1 As Color = Color.FromArgb(0, 84, 166)
    Public ReadOnly PanelBlueColor2 As Color = Color.FromArgb(0, 160, 142)
    Public ReadOnly PanelGoldColor1 As Color = Color.FromArgb(255, 236, 170)
    Public ReadOnly PanelGoldColor2 As Color = Color.FromArgb(232, 181, 58)
    Public ReadOnly PanelGreenColor1 As Color = Color.FromArgb(0, 138, 62)
    Public ReadOnly PanelGreenColor2 As Color = Color.FromArgb(0, 99, 177)
    Public ReadOnly PanelGrayColor1 As Color = Color.FromArgb(96, 96, 96)
    Public ReadOnly PanelGrayColor2 As Color = Color.FromArgb(160, 160, 160)

    ''' <summary>
    ''' Disabled buttons get the system grey text colour, and every other state gets the normal
    ''' control text colour.
    ''' </summary>
    Public Function ButtonForeColor(ByVal state As VisualStyles.PushButtonState) As Color
        If state = VisualStyles.PushButtonState.Disabled Then
            Return SystemColors.GrayText
        End If
        Return SystemColors.ControlText
    End Function

    ''' <summary>
    ''' Draws a whole Vista-style button over bounds: the control's BackColor behind a rounded face
    ''' whose gradient and border follow state, the image centred, the text placed by textAlign and,
    ''' when focused, a focus rectangle.
    ''' </summary>
    Public Sub DrawButtonCustom(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal text As String, ByVal font As Font, ByVal textAlign As ContentAlignment, ByVal focused As Boolean, ByVal state As VisualStyles.PushButtonState, ByVal image As Image, ByVal control As Control)
        ' These are the Normal colours, kept for any state the Select Case does not list.
        Dim top As Color = Color.FromArgb(242, 242, 242)
        Dim bottom As Color = Color.FromArgb(207, 207, 207)
        Dim border As Color = Color.FromArgb(112, 112, 112)
        Select Case state
            Case VisualStyles.PushButtonState.Hot
                top = Color.FromArgb(234, 246, 253)
                bottom = Color.FromArgb(167, 217, 245)
                border = Color.FromArgb(60, 127, 177)
            Case VisualStyles.PushButtonState.Pressed
                top = Color.FromArgb(194, 228, 246)
                bottom = Color.FromArgb(104, 179, 219)
                border = Color.FromArgb(44, 98, 139)
            Case VisualStyles.PushButtonState.Disabled
                top = Color.FromArgb(244, 244, 244)
                ' Top and bottom are the same, so a disabled face is flat, with no gradient.
                bottom = top
                border = Color.FromArgb(173, 178, 181)
            ' Default keeps the Normal face and changes only the border, to the same colour Hot
            ' uses.
            Case VisualStyles.PushButtonState.Default
                border = Color.FromArgb(60, 127, 177)
        End Select

        ' The whole of bounds is filled first, so the corners outside the rounded face show the
        ' control's BackColor.
        Using back As New SolidBrush(control.BackColor)
            g.FillRectangle(back, bounds)
        End Using
        ' The face is one pixel narrower and shorter because a pen draws on the right and bottom
        ' coordinates themselves: for bounds of 75 by 23 at (0, 0), the border runs along x = 74
        ' and y = 22, the last pixels inside.
        Dim face As New Rectangle(bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1)
        ' The gradient brush spans all of bounds rather than face, so its colours run from the top
        ' of the button to the bottom.
        Using path As GraphicsPath = ShapeGenerator.GenerateShape(ShapeKinds.RoundedRectangle, face), _
              fill As New LinearGradientBrush(bounds, top, bottom, LinearGradientMode.Vertical), _
              pen As New Pen(border)
            g.FillPath(fill, path)
            g.DrawPath(pen, path)
        End Using

        If image IsNot Nothing Then
            ' Integer division centres the image, and an image larger than the button gets a
            ' negative offset and reaches past both sides.
            g.DrawImage(image, bounds.X + (bounds.Width - image.Width) \ 2, bounds.Y + (bounds.Height - image.Height) \ 2)
        End If

        Dim flags As TextFormatFlags = TextFormatFlags.SingleLine
        ' Each ContentAlignment value is a single bit, so each mask asks which column textAlign is
        ' in. A left column sets no flag, since left is the TextFormatFlags default. MiddleRight,
        ' for example, gives SingleLine, Right and VerticalCenter.
        If (textAlign And (ContentAlignment.TopCenter Or ContentAlignment.MiddleCenter Or ContentAlignment.BottomCenter)) <> 0 Then
            flags = flags Or TextFormatFlags.HorizontalCenter
        ElseIf (textAlign And (ContentAlignment.TopRight Or ContentAlignment.MiddleRight Or ContentAlignment.BottomRight)) <> 0 Then
            flags = flags Or TextFormatFlags.Right
        End If
        ' Top alignment likewise needs no flag, because top is the default.
        If (textAlign And (ContentAlignment.MiddleLeft Or ContentAlignment.MiddleCenter Or ContentAlignment.MiddleRight)) <> 0 Then
            flags = flags Or TextFormatFlags.VerticalCenter
        ElseIf (textAlign And (ContentAlignment.BottomLeft Or ContentAlignment.BottomCenter Or ContentAlignment.BottomRight)) <> 0 Then
            flags = flags Or TextFormatFlags.Bottom
        End If
        ' The text is inset four pixels from bounds so it stays clear of the border.
        TextRenderer.DrawText(g, text, font, Rectangle.Inflate(bounds, -4, -4), ButtonForeColor(state), flags)

        If focused Then
            ' The focus rectangle sits three pixels in, just inside the face's border.
            ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(bounds, -3, -3))
        End If
    End Sub
End Module
