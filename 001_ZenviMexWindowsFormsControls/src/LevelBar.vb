' Draws a meter whose filled share of the work rectangle is (Value - Minimum) / (Maximum -
' Minimum). It paints either one smooth block or a row of LED segments separated by 1-pixel gaps.
' Both styles use two gradient brushes that span the whole bar: a bright one for the filled part
' and a half-brightness one for the rest. Each segment's color therefore depends on where it sits
' in the bar, not on how full the bar is. Vertical bars fill from the bottom and horizontal ones
' from the left, with StartColor at the filling end and EndColor at the far end.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

''' <summary>
''' Represents a standard level bar control.
''' </summary>
<ToolboxItemFilter("System.Windows.Forms")>
<ToolboxItem(True)>
<DefaultProperty("Value")>
<ToolboxBitmap(GetType(LevelBar))>
Public Class LevelBar
    Inherits ValuePresenter

#Region "Fields"

    Private _EndColor As Color = Color.Red
    Private _LedHeight As Integer = 3
    Private _MiddleColor As Color = Color.Yellow
    Private _orientation As Orientation = Orientation.Horizontal
    Private _Smooth As Boolean = False
    Private _StartColor As Color = Color.Lime

#End Region

#Region "Constructor(s)"

    ''' <summary>
    ''' Initialize the control.
    ''' </summary>
    Public Sub New()

        ' All but Orientation equal their field initialisers, so those setters return without
        ' invalidating; Orientation really changes, from Horizontal to Vertical.
        EndColor = Color.Red
        LedHeight = 3
        MiddleColor = Color.Yellow
        StartColor = Color.Lime
        Orientation = Orientation.Vertical
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Six stops are shared by both gradients: solid end color over the first tenth, a fade to the
    ''' middle color by 0.3, solid middle to 0.45, a fade to the start color by 0.8, then solid
    ''' start to the end. Draw fills in the colors.
    ''' </summary>
    Private Function CreateBlend() As ColorBlend
        Dim blend As New ColorBlend(6)
        blend.Positions(0) = 0.0F
        blend.Positions(1) = 0.1F
        blend.Positions(2) = 0.3F
        blend.Positions(3) = 0.45F
        blend.Positions(4) = 0.8F
        blend.Positions(5) = 1.0F
        Return blend
    End Function

    ''' <summary>
    ''' Halves each channel and drops alpha, so the result is opaque; Red (255,0,0) becomes
    ''' (128,0,0) because CInt rounds 127.5 to even.
    ''' </summary>
    Private Function Darking(c As Color) As Color
        Return Color.FromArgb(CInt(c.R / 2), CInt(c.G / 2), CInt(c.B / 2))
    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' Gets or sets the background color.
    ''' </summary>
    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Overrides Property BackColor As System.Drawing.Color
        Get
            ' This and the other hidden overrides below still forward to the base but are kept out
            ' of the property grid and IntelliSense; the drawing here uses the gauge colors
            ' instead.
            Return MyBase.BackColor
        End Get
        Set(value As System.Drawing.Color)
            MyBase.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the background image.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Overrides Property BackgroundImage As System.Drawing.Image
        Get
            Return MyBase.BackgroundImage
        End Get
        Set(value As System.Drawing.Image)
            MyBase.BackgroundImage = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the default size of control.
    ''' </summary>
    Protected Overrides ReadOnly Property DefaultSize As Size
        Get
            ' The default is tall and narrow, matching the vertical orientation set in the
            ' constructor.
            Return New Size(24, 128)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the end gauge color.
    ''' </summary>
    <Category("Appearance")>
    <Description("End gauge color")>
    <DefaultValue(GetType(Color), "Red")>
    Public Property EndColor As Color

        Get
            Return _EndColor
        End Get
        Set(value As Color)

            If _EndColor <> value Then
                _EndColor = value
                Invalidate()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Overrides Property Font As System.Drawing.Font

        Get
            Return MyBase.Font
        End Get
        Set(value As System.Drawing.Font)
            MyBase.Font = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the foreground color.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Overrides Property ForeColor As Color

        Get
            Return MyBase.ForeColor
        End Get
        Set(value As Color)
            MyBase.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the height of led.
    ''' </summary>
    <Category("Appearance")>
    <Description("Height of leds")>
    <DefaultValue(3)>
    Public Property LedHeight As Integer

        Get
            Return _LedHeight
        End Get
        Set(value As Integer)
            If _LedHeight <> value Then
                ' This is the segment thickness in pixels along the bar's axis; each segment is
                ' followed by a 1-pixel gap.
                _LedHeight = value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the middle gauge color.
    ''' </summary>
    <Category("Appearance")>
    <Description("Middle gauge color")>
    <DefaultValue(GetType(Color), "Yellow")>
    Public Property MiddleColor As Color

        Get
            Return _MiddleColor
        End Get
        Set(value As Color)

            If _MiddleColor <> value Then
                _MiddleColor = value
                Invalidate()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the control's orientation.
    ''' </summary>
    <DefaultValue(0)>
    <Description("Control's orientation")>
    <Category("Appearance")>
    Public Property Orientation As Orientation

        Get
            Return _orientation
        End Get

        Set(value As Orientation)
            If _orientation <> value Then
                _orientation = value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the value indicating whether to use smooth indicator
    ''' or LED style.
    ''' </summary>
    <Category("Appearance")>
    <Description("Smooth indicator visualization style")>
    <DefaultValue(False)>
    Public Property Smooth As Boolean

        Get
            Return _Smooth
        End Get
        Set(value As Boolean)

            If _Smooth <> value Then

                _Smooth = value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the start gauge color.
    ''' </summary>
    <Description("Start gauge color")>
    <Category("Appearance")>
    <DefaultValue(GetType(Color), "Lime")>
    Public Property StartColor As Color

        Get
            Return _StartColor
        End Get

        Set(value As Color)

            If _StartColor <> value Then

                _StartColor = value
                Invalidate()

            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the associated text.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Overrides Property Text As String

        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            MyBase.Text = value
        End Set
    End Property
#End Region

#Region "Overrides"

    ''' <summary>
    ''' Draw the control.
    ''' </summary>
    Protected Overrides Sub Draw(g As Graphics,
                                 r As Rectangle)

        MyBase.Draw(g, r)

        Dim work As Rectangle = WorkRectangle
        Dim gradientBounds As Rectangle = work
        ' Extending the gradient one pixel past every side keeps the work area's edge pixels
        ' inside it, since a linear gradient brush tiles beyond its bounds.
        gradientBounds.Inflate(1, 1)
        ' Fraction of the range that is filled: Minimum 0, Maximum 100 and Value 25 give 0.25, so
        ' a 128-pixel vertical bar has active = 32 filled pixels and background = 96.
        Dim ratio As Single = CSng((Value - Minimum) / (Maximum - Minimum))
        Dim active, background As Integer
        If Orientation = Orientation.Vertical Then
            active = CInt(ratio * work.Height)
            background = work.Height - active
        Else
            active = CInt(ratio * work.Width)
            background = work.Width - active
        End If
        'Prepare the active gradients
        Dim activeBrush As LinearGradientBrush
        ' Vertical mode runs top to bottom, so blend position 0 (EndColor) is at the top; the
        ' 180-degree angle for horizontal runs right to left, putting EndColor at the right.
        ' InterpolationColors replaces the two constructor colors.
        If Orientation = Orientation.Vertical Then
            activeBrush = New LinearGradientBrush(gradientBounds, EndColor, StartColor, LinearGradientMode.Vertical)
        Else
            activeBrush = New LinearGradientBrush(gradientBounds, StartColor, EndColor, 180.0F)
        End If
        Dim blend As ColorBlend = CreateBlend()
        blend.Colors(0) = EndColor
        blend.Colors(1) = EndColor
        blend.Colors(2) = MiddleColor
        blend.Colors(3) = MiddleColor
        blend.Colors(4) = StartColor
        blend.Colors(5) = StartColor
        activeBrush.InterpolationColors = blend
        'Prepare the inactive gradients
        Dim darkBrush As LinearGradientBrush
        If Orientation = Orientation.Vertical Then

            darkBrush = New LinearGradientBrush(gradientBounds,
                                                EndColor,
                                                StartColor,
                                                LinearGradientMode.Vertical)
        Else
            darkBrush = New LinearGradientBrush(gradientBounds,
                                                StartColor,
                                                EndColor,
                                                180.0F)
        End If

        ' The dark blend has the same geometry and stops as the active one at half brightness, so
        ' an unlit region shows a dimmed version of the colors it would have when lit.
        blend = CreateBlend()
        blend.Colors(0) = Darking(EndColor)
        blend.Colors(1) = Darking(EndColor)
        blend.Colors(2) = Darking(MiddleColor)
        blend.Colors(3) = Darking(MiddleColor)
        blend.Colors(4) = Darking(StartColor)
        blend.Colors(5) = Darking(StartColor)

        darkBrush.InterpolationColors = blend

        'Drawing smooth
        If Smooth Then

            ' At Minimum nothing filled is drawn; at Maximum the dark part below is skipped.
            If Value > Minimum Then

                Dim r2 As Rectangle = work

                If Orientation = Orientation.Vertical Then

                    ' Vertical fill keeps the bottom active pixels; with active 32 of 128, the
                    ' filled rectangle starts 96 pixels down.
                    r2.Y += background
                    r2.Height -= background
                Else

                    ' Horizontal fill keeps the leftmost active pixels.
                    r2.Width -= background

                End If

                g.FillRectangle(activeBrush, r2)
            End If

            If Value < Maximum Then

                Dim r2 As Rectangle = work

                ' The unfilled part is the top background pixels, or the right part starting
                ' active pixels in.
                If Orientation = Orientation.Vertical Then

                    r2.Height -= active
                Else

                    r2.Width -= active
                    r2.X += active
                End If
                g.FillRectangle(darkBrush, r2)
            End If
        Else

            ' The black backdrop shows through the 1-pixel gaps between segments.
            g.FillRectangle(Brushes.Black, work)

            If Orientation = Orientation.Vertical Then

                Dim i As Integer = 0
                ' i counts pixels up from the bottom. Each segment covers i up to ledBottom,
                ' clipped to the height, and the loop advances LedHeight + 1 to leave the gap.
                While i < work.Height


                    Dim ledBottom As Integer = i + LedHeight
                    If ledBottom > work.Height Then
                        ledBottom = work.Height
                    End If

                    Dim useBrush As Brush
                    ' A segment is lit when its midpoint lies below the filled height. With
                    ' LedHeight 3 and active 32, the segment at i = 28 gives (28 + 31 + 1) / 2 =
                    ' 30 and is lit, while i = 32 gives 34 and is dark.
                    If (i + ledBottom + 1) / 2 >= active Then
                        useBrush = darkBrush
                    Else
                        useBrush = activeBrush
                    End If

                    Dim led As New Rectangle(work.Left, work.Bottom - ledBottom, work.Width, ledBottom - i)
                    g.FillRectangle(useBrush, led)
                    i += LedHeight + 1
                End While
            Else

                Dim i As Integer = 0
                ' Stepping is the same as in the vertical case, but i counts from the right edge
                ' because the bar fills from the left.
                While i < work.Width

                    Dim ledRight As Integer = i + LedHeight

                    If ledRight > work.Width Then
                        ledRight = work.Width
                    End If

                    Dim useBrush As Brush

                    ' A segment is dark when its midpoint falls in the unfilled right part of
                    ' width work.Width - active. Width 128 and active 32 put the threshold at 96:
                    ' i = 92 gives 94 (dark) and i = 96 gives 98 (lit).
                    If (i + ledRight + 1) / 2 <= work.Width - active Then
                        useBrush = darkBrush
                    Else
                        useBrush = activeBrush
                    End If

                    ' Because i is measured from the right, the segment's left edge is at
                    ' work.Right - ledRight.
                    Dim led As New Rectangle(work.Right - ledRight, work.Top, ledRight - i, work.Height)
                    g.FillRectangle(useBrush, led)
                    i += LedHeight + 1
                End While
            End If
        End If
        ' Both gradient brushes are created on every Draw and released here.
        activeBrush.Dispose()
        darkBrush.Dispose()
        g.Flush()
    End Sub

#End Region
End Class
