' Draws a semicircular analog gauge on top of whatever the inherited Draw paints: an optional
' vertical gradient, a caption, a pointer, and a scale of ticks and numbers over the inherited
' Minimum..Maximum range. Center and Radius derive the dial geometry from the inherited
' WorkRectangle, and Draw scales that radius down into rings for the pointer, ticks and numbers.
' Each position, whether of the pointer or a tick, becomes an angle measured from the vertical and
' is mapped to a point with the same sine and cosine formula used in DrawPointer. Every property
' setter stores its value and calls Invalidate only when the value changes, so the next paint
' picks it up.
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.ComponentModel

<ToolboxItem(True)> _
<ToolboxItemFilter("System.Windows.Forms")> _
Public Class Meter
    Inherits ValuePresenter

#Region "Construction"

    ''' <summary>
    ''' Assigns the defaults through the public setters; since the fields already start with these
    ''' same values, each setter sees no change and no repaint is queued.
    ''' </summary>
    Public Sub New()
        DangerColor = Color.Red
        DangerValue = 70
        LargeTickFrequency = 20
        NumberFrequency = 25
        PointerColor = Color.Red
        ShowNumbers = True
        SmallTickFrequency = 5
        TotalAngle = 130
    End Sub

    ''' <summary>
    ''' The pivot sits at the horizontal middle of WorkRectangle on its bottom edge, so the dial
    ''' opens upward; for a rectangle spanning X 0 to 161 the midpoint 80.5 rounds to 80 under
    ''' banker's rounding.
    ''' </summary>
    Private ReadOnly Property Center() As Point
        Get
            Dim r As Rectangle = WorkRectangle
            Return New Point(CInt(Math.Round((r.Left + r.Right) / 2.0)), r.Bottom)
        End Get
    End Property

    ''' <summary>
    ''' Picks the largest radius whose upper half-disc fits: half the width when the rectangle is at
    ''' least half as tall as it is wide, otherwise the full height. A 160 x 100 area gives 80, and
    ''' a 160 x 60 area gives 60.
    ''' </summary>
    Private ReadOnly Property Radius() As Integer
        Get
            Dim r As Rectangle = WorkRectangle
            If r.Height >= r.Width / 2.0 Then
                Return CInt(Math.Round(r.Width / 2.0))
            Else
                Return r.Height
            End If
        End Get
    End Property

    ''' <summary>
    ''' Angle is the sweep from the minimum end in degrees; subtracting it from half of TotalAngle
    ''' turns it into a tilt from straight up, positive to the left. With TotalAngle 130, an angle
    ''' of 0 tilts 65 degrees left, 65 points straight up and 130 tilts 65 degrees right; the Y term
    ''' is subtracted because screen Y grows downward.
    ''' </summary>
    Private Sub DrawPointer(ByVal g As Graphics, ByVal p As Point, ByVal angle As Single, ByVal rad As Single)
        Dim a As Single = TotalAngle / 2.0F - angle
        Dim x As Double = p.X - Math.Sin(a / 180.0F * Math.PI) * rad
        Dim y As Double = p.Y - Math.Cos(a / 180.0F * Math.PI) * rad
        Dim p1 As Point = New Point(CInt(Math.Round(x)), CInt(Math.Round(y)))
        Using pen As New Pen(PointerColor)
            g.DrawLine(pen, p, p1)
        End Using

    End Sub
#End Region

#Region "Properties"
    Private _DangerColor As Color = Color.Red
    <Category("Appearance")> _
        <Description("Danger color.")> _
        <DefaultValue(GetType(Color), "Red")> _
        Public Property DangerColor() As Color
        Get
            Return _DangerColor
        End Get
        Set(ByVal value As Color)
            If Me.DangerColor = value Then Exit Property
            _DangerColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Scale ticks whose value is at least this number are drawn with DangerColor; only the ticks
    ''' change color, and the pointer keeps PointerColor.
    ''' </summary>
    Private _DangerValue As Integer = 70
    <Description("Danger Value"), Category("Behavior"), DefaultValue(70)> _
    Public Property DangerValue() As Integer
        Get
            Return Me._DangerValue
        End Get
        Set(ByVal value As Integer)
            If Me._DangerValue <> value Then
                Me._DangerValue = value
                Invalidate()
            End If
        End Set
    End Property

    Protected Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
        Get
            Return New Size(168, 96)
        End Get
    End Property

    Private _LargeTickFrequency As Integer = 20
    <DefaultValue(20), Category("Appearance"), Description("Define frequency of large ticks")> _
    Public Property LargeTickFrequency() As Integer
        Get
            Return _LargeTickFrequency
        End Get
        Set(ByVal value As Integer)
            If _LargeTickFrequency <> value Then
                _LargeTickFrequency = value
                Invalidate()
            End If
        End Set
    End Property

    Private _NumberFrequency As Integer = 25
    <Description("Define frequency of numbers"), DefaultValue(25), Category("Appearance")> _
    Public Property NumberFrequency() As Integer
        Get
            Return _NumberFrequency
        End Get
        Set(ByVal value As Integer)
            If _NumberFrequency <> value Then
                _NumberFrequency = value
                Invalidate()
            End If
        End Set
    End Property

    Private _PointerColor As Color = Color.Red
    <Category("Appearance"), Description("Color of the  pointer"), DefaultValue(GetType(Color), "Red")> _
    Public Property PointerColor() As Color
        Get
            Return Me._PointerColor
        End Get
        Set(ByVal value As Color)
            If Me._PointerColor <> value Then
                Me._PointerColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    Private _ShowGradient As Boolean = False
    <Description("Gets or sets whether control should use gradient background")> _
    <Category("Appearance")> _
    <DefaultValue(False)> _
    Public Property ShowGradient() As Boolean
        Get
            Return Me._ShowGradient
        End Get
        Set(ByVal value As Boolean)
            If Me._ShowGradient <> value Then
                _ShowGradient = value
                Invalidate()
            End If
        End Set
    End Property

    Private _ShowNumbers As Boolean = True
    <Category("Appearance"), _
        DefaultValue(True), _
        Description("Indicate if the control paints scale numbers")> _
        Public Property ShowNumbers() As Boolean
        Get
            Return Me._ShowNumbers
        End Get
        Set(ByVal value As Boolean)
            If Me._ShowNumbers <> value Then
                Me._ShowNumbers = value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Step in scale units between consecutive ticks; it also decides which values are visited at
    ''' all, so long ticks and numbers only appear on values this step lands on.
    ''' </summary>
    Private _SmallTickFrequency As Integer = 5
    <DefaultValue(5), Description("Define frequency of small ticks"), Category("Appearance")> _
    Public Property SmallTickFrequency() As Integer
        Get
            Return Me._SmallTickFrequency
        End Get
        Set(ByVal value As Integer)
            If Me._SmallTickFrequency <> value Then
                Me._SmallTickFrequency = value
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Degrees swept between the Minimum and Maximum ends, split evenly on either side of vertical;
    ''' a value of 180 brings both ends down to the baseline through Center.
    ''' </summary>
    Private _TotalAngle As Integer = 130
    <Category("Behavior"), _
        DefaultValue(130), _
        Description("Angle behind minimum and maximum positions")> _
        Public Property TotalAngle() As Integer
        Get
            Return Me._TotalAngle
        End Get
        Set(ByVal value As Integer)
            If Me._TotalAngle <> value Then
                Me._TotalAngle = value
                Invalidate()
            End If
        End Set
    End Property

#End Region

#Region "Methods"

    'draw background, scale lines and caption
    Protected Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal r As System.Drawing.Rectangle)
        ' The base class paints first, so the gradient, scale and pointer below are layered over
        ' its output.
        MyBase.Draw(g, r)

        'define work rectangle
        Dim wr As Rectangle = Me.WorkRectangle

        'define pens and brushes
        Dim normalPen As Pen = New Pen(ForeColor)
        Dim dangerPen As New Pen(Me.DangerColor)

        ' The gradient runs top to bottom, from the color GraphicsUtils.ScaleColor returns for
        ' BackColor and 0.5 to BackColor itself, and covers only WorkRectangle.
        If ShowGradient = True Then
            'use gradient brush to draw background
            Dim gBrush As Drawing.Brush = New System.Drawing.Drawing2D.LinearGradientBrush(wr, GraphicsUtils.ScaleColor(BackColor, 0.5F), BackColor, Drawing2D.LinearGradientMode.Vertical)
            g.FillRectangle(gBrush, wr)
            gBrush.Dispose()
        End If

        Dim b As Drawing.Brush = New SolidBrush(ForeColor)

        'define meter center and radius
        Dim meterCenter As Point = Me.Center
        ' The dial uses 80 percent of Radius, leaving room outside the ticks for the numbers.
        Dim rad As Integer = CInt(Me.Radius * 0.8F)

        'draw pointer
        Dim percentage As Single = CSng(Me.Value - Me.Minimum) / CSng(Me.Maximum - Me.Minimum)
        ' Value is not clamped, so a value outside Minimum..Maximum swings the pointer past the
        ' scale ends. With range 0 to 100, Value 25 and TotalAngle 130, percentage is 0.25 and
        ' angle 32.5, which DrawPointer turns into a tilt of 32.5 degrees left of vertical.
        Dim angle As Single = percentage * TotalAngle

        'draw caption above the center
        If Me.Text <> "" Then
            g.DrawString(Me.Text, Me.Font, b, _
                New Point(meterCenter.X - CInt(g.MeasureString(Me.Text, Me.Font).Width / 2.0F), _
                CInt(meterCenter.Y - 15 - Me.Font.Height / 2)))
        End If

        ' The pointer runs to 0.8 of rad, which is 64 percent of Radius, reaching past the inner
        ' ends of the ticks at 0.7 of rad.
        DrawPointer(g, meterCenter, angle, rad * 0.8F)

        ' Three radii in pixels: every tick starts at smallR, short ticks end 3 pixels out at
        ' largeR, long ticks end 9 pixels out at largeNumberR, and numbers are centered one font
        ' height beyond that. With rad 64, smallR is 45, largeR is 48 and largeNumberR is 54.
        Dim smallR As Integer = CInt(rad * 0.7F)
        Dim largeR As Integer = smallR + 3
        Dim largeNumberR As Integer = largeR + 6

        'draw scale
        Dim i As Integer
        ' A SmallTickFrequency below 1 draws no scale: a step of zero never advances i, so the
        ' loop is left at once, and a negative step skips it.
        For i = Me.Minimum To Me.Maximum Step Me.SmallTickFrequency
            If Me.SmallTickFrequency < 1 Then Exit For
            percentage = CSng(i - Me.Minimum) / (Me.Maximum - Me.Minimum)
            Dim fangle As Single = percentage * TotalAngle
            Dim a As Single = TotalAngle / 2.0F - fangle
            Dim x0 As Double = meterCenter.X - Math.Sin(a / 180.0F * Math.PI) * smallR
            Dim y0 As Double = meterCenter.Y - Math.Cos(a / 180.0F * Math.PI) * smallR
            Dim tickRadius As Double = largeR
            ' Long ticks fall on multiples of LargeTickFrequency counted from zero, not from
            ' Minimum. With Minimum 3 and step 5 no tick value is a multiple of 20, so none is
            ' long. A zero LargeTickFrequency or NumberFrequency draws no long ticks or numbers.
            If Me.LargeTickFrequency <> 0 AndAlso (i Mod Me.LargeTickFrequency) = 0 Then tickRadius = largeNumberR
            ' Numbers follow the same from-zero rule, are formatted by the inherited FormatValue,
            ' and are centered on their anchor point by subtracting half the measured text size.
            If Me.ShowNumbers AndAlso Me.NumberFrequency <> 0 AndAlso (i Mod Me.NumberFrequency) = 0 Then
                'check if we are on the NumberFrequency tick
                Dim numberRadius As Integer = largeNumberR + Me.Font.Height
                Dim x2 As Double = meterCenter.X - Math.Sin(a / 180.0F * Math.PI) * numberRadius
                Dim y2 As Double = meterCenter.Y - Math.Cos(a / 180.0F * Math.PI) * numberRadius
                Dim s As String = Me.FormatValue(i)
                Dim sz As SizeF = g.MeasureString(s, Me.Font)
                x2 -= sz.Width / 2.0!
                y2 -= sz.Height / 2.0!
                'draw number
                g.DrawString(s, Me.Font, b, New Point(CInt(Math.Round(x2)), CInt(Math.Round(y2))))

            End If
            Dim x1 As Double = meterCenter.X - Math.Sin(a / 180.0F * Math.PI) * tickRadius
            Dim y1 As Double = meterCenter.Y - Math.Cos(a / 180.0F * Math.PI) * tickRadius
            Dim P0 As New PointF(CSng(x0), CSng(y0))
            Dim P1 As New PointF(CSng(x1), CSng(y1))

            ' The comparison uses the tick value, not its angle, so with DangerValue 70 and step 5
            ' the tick at 70 and every later one use dangerPen.
            If i < DangerValue Then
                g.DrawLine(normalPen, P0, P1)
            Else
                g.DrawLine(dangerPen, P0, P1)
            End If

            'draw bottom caption
            g.DrawString(Me.Text, Me.Font, b, _
                New Point(meterCenter.X - CInt(g.MeasureString(Me.Text, Me.Font).Width / 2.0F), _
                CInt(meterCenter.Y + largeNumberR + Me.Font.Height / 2)))
        Next
        normalPen.Dispose()
        dangerPen.Dispose()
        b.Dispose()

        g.Flush()

    End Sub

    'check which property has changed
    Protected Overloads Overrides Sub OnTextChanged(ByVal e As EventArgs)
        ' Text feeds the caption, so a change repaints before the base raises TextChanged.
        Invalidate()
        MyBase.OnTextChanged(e)
    End Sub
#End Region
End Class
