' Paints a panel background as a linear gradient between two colors, then draws a line of text
' with adjustable transparency and an optional image on top, all from OnPaintBackground. ColorSet
' is the usual way to pick colors: its setter writes both gradient colors and the text color in
' one step, while BackColor1, BackColor2 and ForeColor can override them afterwards. GradientType
' chooses among a single sweep, a mirrored two-half sweep and a banded button look, and
' Orientation sets the sweep direction. Clicks that land inside the image's bounds raise
' ImageClicked before the usual mouse click handling.
Imports System
Imports System.Drawing.Drawing2D
Imports System.Drawing

Imports System.Windows.Forms
Imports System.ComponentModel

<ToolboxItem(True), ToolboxItemFilter("System.Windows.Forms")> _
Partial Public Class VistaGradientPanel

    ''' <summary>
    ''' Choosing a color set here fills in the gradient and text colors, which would otherwise start
    ''' as empty colors.
    ''' </summary>
    Sub New()
        MyBase.New()
        ColorSet = VistaPanelColorSet.BlueGreen
    End Sub

    ''' <summary>
    ''' Any value other than Full or Half, including VistaButtonStyle, takes the banded branch in
    ''' OnPaintBackground. Half is the zero value, so a new panel starts with the mirrored gradient.
    ''' </summary>
    Public Enum VistaPanelGradientType
        Half
        Full
        VistaButtonStyle = 98
    End Enum
    ''' <summary>
    ''' Custom has no branch in the ColorSet setter, so selecting it keeps whatever colors are
    ''' current.
    ''' </summary>
    Public Enum VistaPanelColorSet
        GoldColors
        BlueGreen
        GreenBlue
        Gray
        WizardDialog
        Custom = 99
    End Enum


#Region "Properties"
    <Description("Click [...] to show the About Dialog"), _
    EditorBrowsable(ComponentModel.EditorBrowsableState.Never), _
    Editor(GetType(AboutBoxEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public ReadOnly Property About() As String
        Get
            Return "Version " & My.Application.Info.Version.ToString & ". " & My.Application.Info.Copyright
        End Get

    End Property

    ''' <summary>
    ''' BorderStyle and BackColor keep the base behavior but are hidden from the property grid and
    ''' IntelliSense, leaving BackColor1 and BackColor2 as the visible color settings.
    ''' </summary>
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never), _
     Browsable(False)> _
    Public Overloads Property BorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return MyBase.BorderStyle
        End Get
        Set(ByVal value As System.Windows.Forms.BorderStyle)
            MyBase.BorderStyle = value
        End Set
    End Property

    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never), Browsable(False)> _
    Public Overloads Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            MyBase.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike BackColor2, this setter also copies the color into the base BackColor, and it
    ''' invalidates even when the value is unchanged.
    ''' </summary>
    Private _Color1 As Color
    <Browsable(True), _
        EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
        [ReadOnly](False), _
        Description("First back color")> _
    Public Overloads Property BackColor1() As Color
        Get
            Return _Color1
        End Get
        Set(ByVal value As Color)
            _Color1 = value
            MyBase.BackColor = value
            Invalidate()
        End Set
    End Property

    Private _Color2 As Color
    <Browsable(True), _
        EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
        [ReadOnly](False), _
        Description("First back color")> _
    Public Property BackColor2() As Color
        Get
            Return _Color2
        End Get
        Set(ByVal value As Color)
            _Color2 = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The setter assigns the backing fields directly rather than going through BackColor1 and
    ''' ForeColor, so the base BackColor is not updated here, and a repaint is queued even when the
    ''' set does not change.
    ''' </summary>
    Private _ColorSet As VistaPanelColorSet
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
     Browsable(True), _
     [ReadOnly](False), _
     Description("Color scheme of the panel")> _
    Public Property ColorSet() As VistaPanelColorSet
        Get
            Return _ColorSet
        End Get
        Set(ByVal value As VistaPanelColorSet)
            _ColorSet = value
            If _ColorSet = VistaPanelColorSet.BlueGreen Then
                _Color1 = VistaColors.PanelBlueColor1
                _Color2 = VistaColors.PanelBlueColor2
                _ForeColor = Color.White
            ElseIf _ColorSet = VistaPanelColorSet.GoldColors Then
                _Color1 = VistaColors.PanelGoldColor1
                _Color2 = VistaColors.PanelGoldColor2
                _ForeColor = Color.Black
            ElseIf _ColorSet = VistaPanelColorSet.GreenBlue Then
                _Color1 = VistaColors.PanelGreenColor1
                _Color2 = VistaColors.PanelGreenColor2
                _ForeColor = Color.White
            ElseIf _ColorSet = VistaPanelColorSet.Gray Then
                _Color1 = VistaColors.PanelGrayColor1
                _Color2 = VistaColors.PanelGrayColor2
                _ForeColor = Color.White
            ElseIf _ColorSet = VistaPanelColorSet.WizardDialog Then
                _Color1 = Color.White
                _Color2 = Color.White
                _ForeColor = Color.Black
            End If
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Kept in its own field and used for the text brush; the base ForeColor is never assigned from
    ''' here.
    ''' </summary>
    Private _ForeColor As Color
    Overrides Property ForeColor() As Color
        Get
            Return _ForeColor
        End Get
        Set(ByVal value As Color)
            If _ForeColor <> value Then
                _ForeColor = value
                Invalidate()
            End If
        End Set
    End Property


    Private _GradientType As VistaPanelGradientType
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
     Browsable(True), _
     [ReadOnly](False), _
     Description("Length of the gradient")> _
    Public Property GradientType() As VistaPanelGradientType
        Get
            Return _GradientType
        End Get
        Set(ByVal value As VistaPanelGradientType)
            If _GradientType <> value Then
                _GradientType = value
                Invalidate()
            End If
        End Set
    End Property

    Private _Image As Image
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
     Browsable(True), _
     [ReadOnly](False), _
     Description("Image to draw on the control")> _
    Public Property Image() As System.Drawing.Image
        Get
            Return _Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            If _Image IsNot value Then
                _Image = value
                Invalidate()
            End If
        End Set
    End Property

    Private _ImageLocation As Point
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
     Browsable(True), _
     [ReadOnly](False), _
     Description("Location of the image to draw")> _
    Public Property ImageLocation() As System.Drawing.Point
        Get
            Return _ImageLocation
        End Get
        Set(ByVal value As System.Drawing.Point)
            If _ImageLocation <> value Then
                _ImageLocation = value
                Invalidate()
            End If
        End Set
    End Property

    Private _Orientation As LinearGradientMode
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
     Browsable(True), _
     [ReadOnly](False), _
     Description("Orientation of the gradient")> _
    Public Property Orientation() As System.Drawing.Drawing2D.LinearGradientMode
        Get
            Return _Orientation
        End Get
        Set(ByVal value As System.Drawing.Drawing2D.LinearGradientMode)
            If _Orientation <> value Then
                _Orientation = value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Becomes the alpha channel of the text color. The field starts at 0, so text stays fully
    ''' transparent until a value is set, and Color.FromArgb rejects values outside 0 to 255 with an
    ''' ArgumentException at paint time.
    ''' </summary>
    Private _TextColorAlpha As Integer
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
     Browsable(True), _
     [ReadOnly](False), _
     Description("Alpha (transparency) level of the text")> _
    Public Property TextColorAlpha() As Integer
        Get
            Return _TextColorAlpha
        End Get
        Set(ByVal value As Integer)
            If _TextColorAlpha <> value Then
                _TextColorAlpha = value
                Invalidate()
            End If
        End Set
    End Property

    Private _TextLeftOffset As Integer
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Always), _
     Browsable(True), _
     [ReadOnly](False), _
     Description("Left offset of the text in pixels")> _
    Public Property TextLeftOffset() As Integer
        Get
            Return _TextLeftOffset
        End Get
        Set(ByVal value As Integer)
            If _TextLeftOffset <> value Then
                _TextLeftOffset = value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Kept in its own field and drawn by OnPaintBackground. VB string comparison treats Nothing
    ''' like an empty string, so replacing one with the other does not repaint.
    ''' </summary>
    Private _Text As String
    <Browsable(True), _
     [ReadOnly](False), _
     Description("Text to render")> _
    Public Overrides Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            If _Text <> value Then
                _Text = value
                Invalidate()
            End If
        End Set
    End Property

#End Region

#Region "Events"
    ''' <summary>
    ''' Raised from OnMouseClick with the original mouse arguments, before the base click handling
    ''' runs.
    ''' </summary>
    Public Event ImageClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
#End Region

#Region "Methods"
    ''' <summary>
    ''' Everything is drawn here rather than in OnPaint, after the base background has been painted,
    ''' with anti-aliasing turned on.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        Dim r As Rectangle = Me.ClientRectangle

        If GradientType = VistaPanelGradientType.Full Then
            Using gBrush As New Drawing2D.LinearGradientBrush(r, _Color1, _Color2, Orientation)
                e.Graphics.FillRectangle(gBrush, r)
            End Using
        ElseIf GradientType = VistaPanelGradientType.Half Then
            'Paint from the left using Color1 to the right using Color2
            r.Width = (Me.ClientSize.Width / 2) + 1
            ' The first half is one pixel wider than half the client width; the division yields a
            ' Double that is rounded into the Integer width. A panel 200 pixels wide gives a width
            ' of 101, covering X 0 to 100, filled from Color1 to Color2.
            Using gBrush As New Drawing2D.LinearGradientBrush(r, _Color1, _Color2, Orientation)
                e.Graphics.FillRectangle(gBrush, r)
            End Using
            'Start after the our rect has ended
            r.X = r.Width - 2
            ' The second rectangle starts 2 pixels before the first one ends and is 4 pixels
            ' wider, so with width 200 it spans X 99 to 203. It overlaps the seam by two pixels
            ' and runs past the right edge, and its reversed colors mirror the first half.
            r.Width = r.Width + 4
            Using gBrush As New Drawing2D.LinearGradientBrush(r, _Color2, _Color1, Orientation)
                e.Graphics.FillRectangle(gBrush, r)
            End Using
        Else 'Windows 7 style button
            Using gBrush As New Drawing2D.LinearGradientBrush(r, _Color1, _Color2, _Orientation)
                ' Factor 0 is Color1 and factor 1 is Color2. The color reaches halfway at 35
                ' percent of the sweep, then jumps straight to Color2 at that same position,
                ' giving a hard band edge, and fades back to 60 percent of the way toward Color2
                ' at the end.
                Dim blend As New Drawing2D.Blend(4)
                blend.Positions(0) = 0.0F
                blend.Factors(0) = 0.0F

                blend.Positions(1) = 0.35F
                blend.Factors(1) = 0.5F

                blend.Positions(2) = 0.35F
                blend.Factors(2) = 1.0F

                blend.Positions(3) = 1.0F
                blend.Factors(3) = 0.6F

                gBrush.Blend = blend

                e.Graphics.FillRectangle(gBrush, r)
            End Using
        End If
        ' Text is drawn only when non-empty, starting TextLeftOffset pixels from the left and
        ' centered vertically using the font height on this Graphics.
        If _Text <> "" Then
            'Set text with transparent alpha
            Dim textColor As Color = Color.FromArgb(_TextColorAlpha, _ForeColor.R, _ForeColor.G, _ForeColor.B)
            Using textBrush As New SolidBrush(textColor)
                'Vertically center text
                Dim textCenter As Integer = CInt(Me.ClientRectangle.Height / 2 - Me.Font.GetHeight(e.Graphics) / 2)
                e.Graphics.DrawString(_Text, Me.Font, textBrush, _TextLeftOffset, textCenter)
            End Using
        End If
        ' The image is drawn last, above the gradient and text, at ImageLocation in client
        ' coordinates, without being fitted to the panel.
        If _Image IsNot Nothing Then e.Graphics.DrawImage(_Image, _ImageLocation)

    End Sub
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        'check if we clicked on the image
        If _Image Is Nothing Then
            ' Without an image, only the base click handling runs.
            MyBase.OnMouseClick(e)
            Exit Sub
        End If

        ' A 16 x 16 image at (4, 4) reacts for X and Y from 4 to 19.
        If e.Location.X >= _ImageLocation.X And e.Location.X < _ImageLocation.X + _Image.Width Then
            If e.Location.Y >= _ImageLocation.Y And e.Location.Y < _ImageLocation.Y + _Image.Height Then
                ' The hit test uses half-open bounds, so the pixel at X plus Width falls outside;
                ' the base MouseClick still runs after the event.
                RaiseEvent ImageClicked(Me, e)
            End If
        End If
        MyBase.OnMouseClick(e)
    End Sub
#End Region
End Class
