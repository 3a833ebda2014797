' A rotary knob built on ValuePresenter: the current Value sets the angle of a small LED dot on a
' shaded face, with ticks, numbers and the Text caption drawn around the rim and, optionally, the
' value printed in the middle. Draw computes the sweep angle, DrawDial paints the face and calls
' DrawPointer for the dot, and Draw then adds the tick ring. PointToValue inverts the same angle
' convention around Center, so drawing and point mapping agree. The dot switches to ActiveLedColor
' while the control holds mouse capture, and each property repaints only when its value changes.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

<DefaultProperty("Value"), DefaultEvent("ValueChanged"), ToolboxItem(True), ToolboxItemFilter("System.Windows.Forms"), ToolboxBitmap(GetType(Knob))> _
Public Class Knob
    Inherits ValuePresenter

    ''' <summary>
    ''' These initial values match the DefaultValue attributes, so the designer sees an untouched
    ''' knob as holding only default values.
    ''' </summary>
    Private _ActiveLedColor As Color = Color.LightGreen
    Private _DialColor As Color = Color.White
    Private _DialRadius As Integer = 30
    Private _InactiveLedColor As Color = Color.Green
    Private _LargeTickFrequency As Integer = 10
    Private _ShowNumbers As Boolean = True
    Private _ShowTicks As Boolean = True
    Private _ShowValue As Boolean = False
    Private _SmallTickFrequency As Integer = 2
    Private _TotalAngle As Integer = 270

    ''' <summary>
    ''' Each assignment equals the field's initial value, so the setters find no change and skip
    ''' Invalidate. The Selectable style set at the end lets the knob receive focus.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' init properties

        Me.ActiveLedColor = Color.LightGreen
        Me.DialColor = Color.White
        Me.DialRadius = 30
        Me.InactiveLedColor = Color.Green
        Me.LargeTickFrequency = 10
        Me.ShowNumbers = True
        Me.ShowTicks = True
        Me.SmallTickFrequency = 2
        Me.TotalAngle = 270
        Me.SetStyle(ControlStyles.Selectable, True)
    End Sub

    ''' <summary>
    ''' Returns the midpoint of WorkRectangle, rounded to whole pixels when the floating-point
    ''' quotients go into Point. Top 0 and Bottom 129 give 64.5, which is stored as 64 because
    ''' halves round to even.
    ''' </summary>
    Private ReadOnly Property Center() As Point
        Get
            Dim r As Rectangle = WorkRectangle
            Return New Point((r.Left + r.Right) / 2, (r.Top + r.Bottom) / 2)
        End Get
    End Property

    Protected Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
        Get
            Return New Size(128, 128)
        End Get
    End Property

    Protected Overrides ReadOnly Property Editable() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Fills the face with a radial gradient and places the LED dot. When ShowValue is on, it also
    ''' prints the formatted Value centred in the face's bounding square.
    ''' </summary>
    Private Sub DrawDial(ByVal g As Graphics, ByVal p As Point, ByVal angle As Single)
        Dim DialRectangle As Rectangle = New Rectangle(p.X - Me.DialRadius, p.Y - Me.DialRadius, (Me.DialRadius * 2), (Me.DialRadius * 2))
        ' The gradient centre sits 0.6 radii up and to the left, with a radius of 1.85 radii. That
        ' is just far enough for the face's far lower-right edge, about 1.849 radii away, to stay
        ' inside the path.
        Dim colorCenterX As Single = p.X - (Me.DialRadius * 0.6!)
        Dim colorCenterY As Single = p.Y - (Me.DialRadius * 0.6!)
        Dim colorRadius As Single = Me.DialRadius * 1.85!
        Dim gPath As New GraphicsPath
        gPath.AddEllipse((colorCenterX - colorRadius), (colorCenterY - colorRadius), (colorRadius * 2.0!), (colorRadius * 2.0!))
        Dim brush As New PathGradientBrush(gPath)
        brush.CenterColor = Me.DialColor
        ' The edge colour is DialColor passed through ScaleColor with 0.4.
        brush.SurroundColors = New Color() {GraphicsUtils.ScaleColor(Me.DialColor, 0.4!)}
        ' The state is saved here and restored by EndContainer, so anti-aliasing covers the face,
        ' the dot and the value text but not the ticks that Draw paints later.
        Dim ct As GraphicsContainer = g.BeginContainer
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.FillEllipse(brush, DialRectangle)
        ' The dot is drawn after the face so that it sits on top.
        Me.DrawPointer(g, p, angle)
        If Me.ShowValue Then
            Dim format As New StringFormat
            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center
            Using valueBrush As New SolidBrush(Me.ForeColor)
                g.DrawString(Me.FormatValue(Me.Value), Me.Font, valueBrush, DialRectangle, format)
            End Using
            format.Dispose()
        End If
        g.EndContainer(ct)
        brush.Dispose()
        gPath.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a 5 by 5 pixel dot, 6 pixels inside the face edge, at the angle for the given sweep.
    ''' </summary>
    Private Sub DrawPointer(ByVal g As Graphics, ByVal p As Point, ByVal angle As Single)
        ' The same mapping as the ticks: with TotalAngle 270, sweep 0 puts the dot at lower left
        ' (135), half the sweep puts it at the top (0) and the full sweep puts it at lower right
        ' (-135).
        Dim angleToPaint As Single = (Me.TotalAngle / 2.0!) - angle
        ' With DialRadius 30, the dot's centre sits 24 pixels from the centre of the face.
        Dim pointerRadius As Integer = (Me.DialRadius - 6)
        Dim x As Double = p.X - (Sin((angleToPaint / 180) * PI) * pointerRadius)
        Dim y As Double = p.Y - (Cos((angleToPaint / 180) * PI) * pointerRadius)
        ' An offset of 2 with a size of 5 centres the dot on the rounded point.
        Dim rect As New Rectangle((CInt(x) - 2), (CInt(y) - 2), 5, 5)
        Dim brush As Brush
        ' Capture is True while the control holds mouse capture, and only then is the dot drawn in
        ' the active colour.
        If Me.Capture Then
            brush = New SolidBrush(Me.ActiveLedColor)
        Else
            brush = New SolidBrush(Me.InactiveLedColor)
        End If
        g.FillEllipse(brush, rect)
        brush.Dispose()
    End Sub

#Region "properties"
    ''' <summary>
    ''' The colour of the dot while the control has mouse capture.
    ''' </summary>
    <Description("Active led color"), DefaultValue(GetType(Color), "LightGreen"), Category("Appearance")> _
    Public Property ActiveLedColor() As Color
        Get
            Return Me._ActiveLedColor
        End Get
        Set(ByVal value As Color)
            If (value <> Me._ActiveLedColor) Then
                Me._ActiveLedColor = value
                Me.Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(GetType(Color), "White"), Description("Color of the dial")> _
    Public Property DialColor() As Color
        Get
            Return Me._DialColor
        End Get
        Set(ByVal Value As Color)
            If (Me._DialColor <> Value) Then
                Me._DialColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property


    ''' <summary>
    ''' The radius of the face. The dot, ticks, numbers and caption are all placed relative to it.
    ''' </summary>
    <Category("Appearance"), DefaultValue(30), Description("Radius of dial")> _
    Public Property DialRadius() As Integer
        Get
            Return Me._DialRadius
        End Get
        Set(ByVal Value As Integer)
            If (Me._DialRadius <> Value) Then
                Me._DialRadius = Value
                Me.Invalidate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The colour of the dot whenever the control does not have mouse capture.
    ''' </summary>
    <Category("Appearance"), Description("Inactive led color"), DefaultValue(GetType(Color), "Green")> _
    Public Property InactiveLedColor() As Color
        Get
            Return Me._InactiveLedColor
        End Get
        Set(ByVal value As Color)
            If (value <> Me.InactiveLedColor) Then
                Me._InactiveLedColor = value
                Me.Invalidate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Values that are exact multiples of this number get long ticks and, when ShowNumbers is on, a
    ''' label.
    ''' </summary>
    <Description("Define frequency of large ticks"), DefaultValue(10), Category("Appearance")> _
    Public Property LargeTickFrequency() As Integer
        Get
            Return Me._LargeTickFrequency
        End Get
        Set(ByVal Value As Integer)
            If (Me._LargeTickFrequency <> Value) Then
                Me._LargeTickFrequency = Value
                Me.Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(True), Description("Indicate if the control paints dial numbers")> _
    Public Property ShowNumbers() As Boolean
        Get
            Return Me._ShowNumbers
        End Get
        Set(ByVal Value As Boolean)
            If (Me._ShowNumbers <> Value) Then
                Me._ShowNumbers = Value
                Me.Invalidate()
            End If
        End Set
    End Property
    <DefaultValue(True), Description("Indicate if the control paints dial ticks"), Category("Appearance")> _
    Public Property ShowTicks() As Boolean
        Get
            Return Me._ShowTicks
        End Get
        Set(ByVal Value As Boolean)
            If (Me._ShowTicks <> Value) Then
                Me._ShowTicks = Value
                Me.Invalidate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' When True, DrawDial prints FormatValue(Value) in the centre of the face.
    ''' </summary>
    <Description("Indicate if the control paints current value"), DefaultValue(False), Category("Appearance")> _
    Public Property ShowValue() As Boolean
        Get
            Return Me._ShowValue
        End Get
        Set(ByVal Value As Boolean)
            If (Me._ShowValue <> Value) Then
                Me._ShowValue = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(2), Description("Define frequency of small ticks"), Category("Appearance")> _
    Public Property SmallTickFrequency() As Integer
        Get
            Return Me._SmallTickFrequency
        End Get
        Set(ByVal Value As Integer)
            If (Me._SmallTickFrequency <> Value) Then
                Me._SmallTickFrequency = Value
                Me.Invalidate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The number of degrees between the Minimum and Maximum positions, split evenly either side of
    ''' straight up.
    ''' </summary>
    <DefaultValue(270), Category("Appearance"), Description("Angle behind minimum and maximum positions")> _
    Public Property TotalAngle() As Integer
        Get
            Return Me._TotalAngle
        End Get
        Set(ByVal Value As Integer)
            If (Me._TotalAngle <> Value) Then
                Me._TotalAngle = Value
                Me.Invalidate()
            End If
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Works out the sweep angle for Value, paints the face through DrawDial, then draws the tick
    ''' ring and finally the Text caption below everything else.
    ''' </summary>
    Protected Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal r As System.Drawing.Rectangle)
        MyBase.Draw(g, r)

        Dim foreBrush As Brush
        Dim pen As Pen = New Pen(Me.ForeColor)

        Dim centerPoint As Point

        Dim rate As Single
        Dim angleF As Single

        'color for texts
        foreBrush = New SolidBrush(Me.ForeColor)

        centerPoint = Me.Center()

        'dibujar dial
        rate = CType((Me.Value - Me.Minimum), Single) / CType((Me.Maximum - Me.Minimum), Single)
        ' rate is the fraction of the range covered by Value. Minimum 10, Maximum 110 and Value 60
        ' give 0.5, which is a sweep of 135 degrees with TotalAngle 270 and puts the dot at the
        ' top.
        angleF = (rate * Me.TotalAngle)

        DrawDial(g, centerPoint, angleF)

        'ticks and numers radius
        Dim smallR As Integer = (Me.DialRadius + 2)
        ' With DialRadius 30, small ticks run from 32 to 35, large ticks from 32 to 40, and labels
        ' are centred at 40 plus the font height.
        Dim largeR As Integer = (smallR + 3)
        'larger numbers radius
        Dim largeNumberR As Integer = (largeR + 5)


        Dim curValue As Integer
        Dim x1 As Double
        Dim y1 As Double
        Dim tickRadius As Double
        Dim x2 As Double
        Dim y2 As Double
        Dim valueAngle As Single
        Dim angle As Single

        ' A SmallTickFrequency below 1 draws no ticks, as this loop would never end.
        If Me.ShowTicks AndAlso Me.SmallTickFrequency > 0 Then
            ' Starts at Minimum and steps by SmallTickFrequency, so Maximum gets a tick only when
            ' the range divides evenly by the step.
            curValue = Me.Minimum
            Do While (curValue <= Me.Maximum)
                rate = CType((curValue - Me.Minimum), Single) / CType((Me.Maximum - Me.Minimum), Single)
                'angulo
                valueAngle = (rate * Me.TotalAngle)
                ' Uses the same sweep-to-angle rule as DrawPointer, so the dot points at the tick
                ' for its own value.
                angle = ((Me.TotalAngle / 2.0!) - valueAngle)
                'calculando la equivalencia punto-angulo
                x1 = (centerPoint.X - (Sin((angle / 180) * PI) * smallR))
                y1 = (centerPoint.Y - (Cos((angle / 180) * PI) * smallR))
                ' The Mod test uses the value, not its offset from Minimum. Minimum 1 with step 2
                ' never hits a multiple of 10, and a LargeTickFrequency of 0 draws no large ticks.
                tickRadius = largeR
                'when draw bigger ticks li estara ese valor
                If Me.LargeTickFrequency <> 0 AndAlso ((curValue Mod Me.LargeTickFrequency) = 0) Then
                    tickRadius = largeNumberR
                    If Me.ShowNumbers Then
                        'numberRadius es el radio que usare para pintar ese numero
                        'toca es un poco mas alto para que salga mas lejos
                        Dim numberRadius As Integer = (largeNumberR + Me.Font.Height)

                        Dim VectorXNumber As Double = (centerPoint.X - (Sin((angle / 180) * PI) * numberRadius))
                        Dim VectorYNumber As Double = (centerPoint.Y - (Cos((angle / 180) * PI) * numberRadius))

                        Dim S As String = Me.FormatValue(curValue)
                        Dim size As SizeF = g.MeasureString(S, Me.Font)

                        ' The label's centre is placed on the point at numberRadius by pulling the
                        ' top-left corner back by half the measured size.
                        VectorXNumber = (VectorXNumber - (size.Width / 2))
                        VectorYNumber = (VectorYNumber - (size.Height / 2))
                        g.DrawString(S, Me.Font, foreBrush, New Point(CInt(VectorXNumber), CInt(VectorYNumber)))
                    End If
                End If
                'aqui pinta cada lineas
                x2 = (centerPoint.X - (Sin((angle / 180) * PI) * tickRadius))
                y2 = (centerPoint.Y - (Cos((angle / 180) * PI) * tickRadius))
                ' DrawDial has already closed its container, so the ticks use the earlier
                ' smoothing mode of the Graphics. The endpoints are rounded to whole pixels.
                g.DrawLine(pen, CInt(x1), CInt(y1), CInt(x2), CInt(y2))
                curValue = (curValue + Me.SmallTickFrequency)
            Loop
        End If
        ' The caption is centred horizontally on the centre point, half a font height beyond the
        ' label radius.
        g.DrawString(Me.Text, Me.Font, foreBrush, New Point((centerPoint.X - CInt(g.MeasureString(Me.Text, Me.Font).Width / 2)), CInt(centerPoint.Y + (largeNumberR + (Me.Font.Height / 2)))))
        ' pen and foreBrush are created on each paint and released here.
        pen.Dispose()
        foreBrush.Dispose()

    End Sub

    ''' <summary>
    ''' The caption is part of the painted image, so a change to Text triggers a repaint.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        Me.Invalidate()
        MyBase.OnTextChanged(e)
    End Sub

    ''' <summary>
    ''' Maps the angle of p around Center onto the sweep and clamps the result. Distance from the
    ''' centre is ignored, so every point along one ray gives the same value.
    ''' </summary>
    Protected Overrides Function PointToValue(ByVal p As System.Drawing.Point) As Integer
        Dim centerPoint As Point = Me.Center
        Dim angle As Double

        ' Centre minus point, so a positive dy means above and a positive dx means left, as in
        ' DrawPointer.
        Dim dx As Single = (centerPoint.X - p.X)
        Dim dy As Single = (centerPoint.Y - p.Y)

        ' A dy of 0 would divide by zero. Points level with the centre are exactly 90 degrees
        ' left or right, and the centre itself gives -90.
        If (dy = 0.0!) Then
            angle = IIf((dx > 0.0!), 90, -90)
        Else
            ' Atan covers -90 to 90 degrees, which fits points above the centre.
            Dim AtanAngle As Double = ((System.Math.Atan(dx / dy) * 180.0) / PI)
            If (dy > 0.0!) Then
                angle = AtanAngle
            Else
                ' Below the centre, a half turn is added on the left and removed on the right,
                ' giving the -180 to 180 range that DrawPointer uses. Example: dx -1 and dy -1
                ' give Atan 45, which becomes -135, the Maximum end with TotalAngle 270.
                angle = IIf((dx > 0.0!), (AtanAngle + 180), (AtanAngle - 180))
            End If
        End If
        ' relativeAngle undoes the TotalAngle/2 offset. An angle of 0, straight up, gives 135 and
        ' a rate of 0.5 when TotalAngle is 270.
        Dim relativeAngle As Double = (((Me.TotalAngle / 2)) - angle)
        Dim rate As Double = (relativeAngle / (Me.TotalAngle))
        If (rate <= 0.0!) Then
            ' Points in the bottom gap clamp to an end. Those left of straight down return
            ' Minimum, while straight down and points to its right return Maximum.
            Return Me.Minimum
        End If
        If (rate >= 1.0!) Then
            Return Me.Maximum
        End If
        ' CType rounds to the nearest integer with halves going to even. A range of 0 to 10 at
        ' rate 0.25 gives 2.5, which is returned as 2.
        Return (Me.Minimum + CType(((Me.Maximum - Me.Minimum) * rate), Integer))
    End Function

End Class
