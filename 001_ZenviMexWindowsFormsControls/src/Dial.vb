' Draws a rotary dial on top of the ValuePresenter base and turns points back into values. Draw
' converts Value into a sweep angle within TotalAngle. It has DrawDial paint the shaded face, the
' pointer disc, the pointer line and the rotating spokes, then adds small and large ticks, numbers
' and the Text caption around the rim. PointToValue runs the same angle mapping in reverse around
' the shared Center point, so drawing and point mapping agree only while both split TotalAngle
' evenly either side of straight up. Each appearance property repaints the control only when its
' stored value actually changes.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Math

<ToolboxItemFilter("System.Windows.Forms"), ToolboxBitmap(GetType(Dial)), ToolboxItem(True), DefaultEvent("ValueChanged"), DefaultProperty("Value")> _
Public Class Dial
    Inherits ValuePresenter

    ''' <summary>
    ''' The field initialisers match the DefaultValue attributes on the properties below, so the
    ''' designer treats an untouched control as unchanged and does not serialize these values.
    ''' </summary>
    Private _DialColor As Color = Color.White
    Private _DialRadius As Integer = 30
    Private _LargeTickFrequency As Integer = 10
    Private _PointerColor As Color = Color.Red
    Private _PointerRadius As Integer = 20
    Private _ShowNumbers As Boolean = True
    Private _ShowTicks As Boolean = True
    Private _SmallTickFrequency As Integer = 2
    Private _TotalAngle As Integer = 270

#Region "routines"
    ''' <summary>
    ''' Paints the face, pointer disc, pointer line and nine spokes for one sweep angle, given as
    ''' the degrees travelled from the Minimum position (0 up to TotalAngle).
    ''' </summary>
    Private Sub DrawDial(ByVal g As Graphics, _
                         ByVal p As Point, _
                         ByVal angle As Single)

        ' Both rectangles are squares centred on p. The disc is filled after the face, so it
        ' covers the face's middle out to PointerRadius.
        Dim PointerRectangle As Rectangle = New Rectangle(p.X - PointerRadius, p.Y - PointerRadius, PointerRadius * 2, PointerRadius * 2)
        Dim DialRectangle As Rectangle = New Rectangle(p.X - DialRadius, p.Y - DialRadius, DialRadius * 2, DialRadius * 2)

        'center of color gradient and its radius
        Dim colorCenterX As Single = p.X - (DialRadius * 0.6F)
        Dim colorCenterY As Single = p.Y - (DialRadius * 0.6F)
        ' The gradient ellipse sits 0.6 radii up and to the left of the centre with a radius of
        ' 1.85 radii. The face's farthest point from that centre is 0.6 × √2 × R + R, about
        ' 1.849R, so the whole face lies just inside the path and every pixel gets a blended
        ' colour.
        Dim colorRadius As Single = DialRadius * 1.85F
        Using gPath As GraphicsPath = New GraphicsPath
            gPath.AddEllipse(colorCenterX - colorRadius, colorCenterY - colorRadius, colorRadius * 2.0F, colorRadius * 2.0F)

            Using brush As PathGradientBrush = New PathGradientBrush(gPath)
                brush.CenterColor = DialColor
                ' The edge colour is DialColor passed through ScaleColor with 0.25, and it blends
                ' toward CenterColor across the path.
                brush.SurroundColors = New Color() {GraphicsUtils.ScaleColor(DialColor, 0.25F)}

                'center of color gradient and its radius
                colorCenterX = p.X + (PointerRadius * 0.6F)
                ' The pointer disc's gradient centre is offset down and to the right, opposite to
                ' the face's offset, and uses factor 0.5, so the disc shades the other way from
                ' the face around it.
                colorCenterY = p.Y + (PointerRadius * 0.6F)
                colorRadius = PointerRadius * 1.85F

                Using gPathPointer As GraphicsPath = New GraphicsPath
                    gPathPointer.AddEllipse(colorCenterX - colorRadius, colorCenterY - colorRadius, colorRadius * 2.0F, colorRadius * 2.0F)

                    Using brushPointer As PathGradientBrush = New PathGradientBrush(gPathPointer)
                        brushPointer.CenterColor = DialColor
                        brushPointer.SurroundColors = New Color() {GraphicsUtils.ScaleColor(DialColor, 0.5F)}

                        ' BeginContainer saves the graphics state and EndContainer restores it.
                        ' Because of that, the AntiAlias mode set here does not carry over to the
                        ' ticks and caption that Draw paints afterwards.
                        Dim ct As GraphicsContainer = g.BeginContainer()

                        g.SmoothingMode = SmoothingMode.AntiAlias

                        g.FillEllipse(brush, DialRectangle)
                        g.FillEllipse(brushPointer, PointerRectangle)

                        ' Turns the sweep into a compass-style angle where 0 is straight up and
                        ' positive values turn left. With TotalAngle 270, sweep 0 gives 135 (lower
                        ' left), 135 gives 0 (top) and 270 gives -135 (lower right), so the
                        ' pointer turns clockwise as the value rises.
                        Dim angleToPaint As Single = (TotalAngle / 2.0F) - angle
                        ' Subtracting Sin from X and Cos from Y puts angle 0 above the centre,
                        ' because screen Y grows downward, and puts positive angles to its left.
                        ' Degrees are turned into radians first.
                        Dim x As Double = p.X - (Sin(angleToPaint / 180.0F * PI) * PointerRadius)
                        Dim y As Double = p.Y - (Cos(angleToPaint / 180.0F * PI) * PointerRadius)
                        Dim pf As PointF = New PointF(x, y)

                        Using pen As Pen = New Pen(PointerColor, 2)
                            g.DrawLine(pen, p, pf)
                        End Using

                        ' The nine spokes are 40 degrees apart and offset by angleToPaint, so they
                        ' turn with the pointer. Each runs from the edge of the pointer disc out
                        ' to the edge of the face.
                        Dim steps As Integer = 9
                        Dim i As Integer
                        ' draw lines
                        For i = 0 To steps - 1
                            Dim curAngle As Single = (360.0F / steps) * i + angleToPaint
                            x = p.X - (Sin(curAngle / 180.0F * PI) * PointerRadius)
                            y = p.Y - (Cos(curAngle / 180.0F * PI) * PointerRadius)
                            Dim p1 As PointF = New PointF(x, y)

                            x = p.X - (Sin(curAngle / 180.0F * PI) * DialRadius)
                            y = p.Y - (Cos(curAngle / 180.0F * PI) * DialRadius)
                            Dim p2 As PointF = New PointF(x, y)

                            g.DrawLine(Pens.Gray, p1, p2)
                        Next

                        g.EndContainer(ct)

                    End Using
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns the midpoint of WorkRectangle. The / operator divides in floating point, and the
    ''' result is rounded into the Point's integer fields with halves going to even: Left 0 and
    ''' Right 127 give 63.5, stored as 64.
    ''' </summary>
    Private ReadOnly Property Center() As Point
        Get
            Dim r As Rectangle = WorkRectangle
            Return New Point((r.Left + r.Right) / 2, (r.Top + r.Bottom) / 2)
        End Get
    End Property
#End Region

#Region "overrides"
    Protected Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
        Get
            Return New Size(128, 128)
        End Get
    End Property

    ''' <summary>
    ''' Paints over what MyBase.Draw produced: first the dial for the current Value, then the tick
    ''' ring and the caption.
    ''' </summary>
    Protected Overrides Sub Draw(ByVal g As System.Drawing.Graphics, _
                                 ByVal r As System.Drawing.Rectangle)

        MyBase.Draw(g, r)

        Using pen As Pen = New Pen(ForeColor)
            Using foreBrush As Brush = New SolidBrush(ForeColor)

                Dim p As Point = Center
                Dim angleF As Single
                ' This is the fraction of the range covered by Value. Minimum 0, Maximum 100 and
                ' Value 25 give 0.25, which is 67.5 degrees of a 270-degree sweep.
                Dim rate As Single = CType(Value - Minimum, Single) / CType(Maximum - Minimum, Single)
                angleF = rate * TotalAngle
                DrawDial(g, p, angleF)

                ' The ring radii grow outward from the face edge. With DialRadius 30, small ticks
                ' span 32 to 35, large ticks span 32 to 40, and numbers are centred at 40 plus the
                ' font height.
                Dim smallR As Integer = DialRadius + 2
                Dim largeR As Integer = smallR + 3
                Dim largeNumberR As Integer = largeR + 5
                Dim curValue As Integer

                Dim x As Double
                Dim y As Double
                Dim tickRadius As Double
                Dim x2 As Double
                Dim y2 As Double
                Dim valueAngle As Single
                Dim angleToPaint As Single
                ' A SmallTickFrequency below 1 draws no ticks, as the loop would never end.
                If ShowTicks AndAlso SmallTickFrequency > 0 Then
                    ' draw ticks
                    curValue = Minimum
                    ' Steps by SmallTickFrequency from Minimum. Maximum gets a tick only when the
                    ' range is a multiple of the step.
                    Do While curValue <= Maximum
                        'calc rate
                        rate = CType(curValue - Minimum, Single) / CType(Maximum - Minimum, Single)
                        'calc angle of the value
                        valueAngle = rate * TotalAngle
                        ' Uses the same sweep-to-angle rule as DrawDial, so each tick sits where
                        ' the pointer points for that value.
                        angleToPaint = (TotalAngle / 2.0F) - valueAngle
                        x = p.X - (Sin(angleToPaint / 180.0F * PI) * smallR)
                        y = p.Y - (Cos(angleToPaint / 180.0F * PI) * smallR)
                        ' The Mod test below uses the value itself, not its offset from Minimum.
                        ' Minimum 1 with step 2 visits only odd values and never draws a large
                        ' tick at frequency 10. A LargeTickFrequency of 0 draws no large ticks.
                        tickRadius = largeR

                        ' larger ticks
                        If LargeTickFrequency <> 0 AndAlso (curValue Mod LargeTickFrequency) = 0 Then
                            ' Large ticks reach out to largeNumberR instead of largeR.
                            tickRadius = largeNumberR
                            If ShowNumbers Then
                                'paint number
                                Dim rnum As Integer = largeNumberR + Font.Height
                                Dim xnum As Double = p.X - (Sin(angleToPaint / 180.0F * PI) * rnum)
                                Dim ynum As Double = p.Y - (Cos(angleToPaint / 180.0F * PI) * rnum)
                                Dim s As String = FormatValue(curValue)
                                Dim size As SizeF = g.MeasureString(s, Font)

                                ' DrawString places the top-left corner at the point it is given.
                                ' Pulling the point back by half the measured width and height
                                ' centres the number on the spot at radius rnum.
                                xnum = xnum - (size.Width / 2.0F)
                                ynum = ynum - (size.Height / 2.0F)

                                'draw number
                                g.DrawString(s, Font, foreBrush, New Point(CInt(xnum), CInt(ynum)))
                            End If
                        End If


                        x2 = p.X - (Sin(angleToPaint / 180.0F * PI) * tickRadius)
                        y2 = p.Y - (Cos(angleToPaint / 180.0F * PI) * tickRadius)

                        ' The endpoints are rounded to whole pixels. These lines are drawn after
                        ' DrawDial's container has restored the caller's smoothing mode.
                        g.DrawLine(pen, CInt(x), CInt(y), CInt(x2), CInt(y2))
                        curValue += SmallTickFrequency
                    Loop
                End If

                ' draw the text
                g.DrawString(Text, Font, foreBrush, New Point(p.X - CInt(g.MeasureString(Text, Font).Width / 2.0F), CInt(p.Y + largeNumberR + (Font.Height / 2))))
            End Using
        End Using
    End Sub

    Protected Overrides ReadOnly Property Editable() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Text is painted as the caption under the dial, so a change to it must trigger a repaint.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        Invalidate()
        MyBase.OnTextChanged(e)
    End Sub

    ''' <summary>
    ''' Measures the angle of p around Center and maps it onto the TotalAngle sweep, clamped to
    ''' Minimum and Maximum. Distance from the centre plays no part. Inside the sweep, the offset is
    ''' converted with CType, which rounds to the nearest integer with halves going to even: a range
    ''' of 0 to 100 at rate 0.125 gives 12.5, which is returned as 12.
    ''' </summary>
    Protected Overrides Function PointToValue(ByVal p As System.Drawing.Point) As Integer

        'calc angle
        Dim centerPoint As Point = Center
        Dim dx As Single
        Dim dy As Single
        Dim angle As Double
        ' This is the centre minus the point, so a positive dy means the point is above the centre
        ' and a positive dx means it is to the left, matching the drawing code's signs.
        dx = centerPoint.X - p.X
        dy = centerPoint.Y - p.Y
        ' For a point level with the centre, dividing by dy would divide by zero. Such points are
        ' exactly 90 degrees to the left (dx > 0) or to the right, and the centre itself falls to
        ' -90.
        If (dy = 0) Then
            angle = IIf(dx > 0, 90, -90)
        Else
            ' Atan only returns -90 to 90 degrees, which fits points above the centre.
            Dim a As Double = Atan(dx / dy) * 180.0 / PI
            If (dy > 0) Then
                angle = a
            Else
                ' Below the centre, the Atan result is pushed half a turn: toward +180 on the left
                ' and toward -180 on the right. Example: dx 1 and dy -1 give Atan -45, which
                ' becomes 135, the Minimum position for TotalAngle 270.
                angle = IIf(dx > 0, a + 180.0, a - 180.0)
            End If
        End If

        'calc relative angle
        Dim relativeAngle As Double = ((TotalAngle / 2.0) - angle)
        'calc relation value/totalAngle
        Dim rate As Double = relativeAngle / TotalAngle
        'calc relative value
        If rate <= 0 Then
            ' Points in the gap below the sweep snap to an end. With TotalAngle 270, a point just
            ' left of straight down gives about 180, a rate near -1/6, and returns Minimum.
            ' Straight down gives -180, a rate of about 1.17, and returns Maximum.
            Return Minimum
        ElseIf rate >= 1 Then
            Return Maximum
        End If

        'approximate value
        Return Minimum + CType((Maximum - Minimum) * rate, Integer)

    End Function

#End Region

#Region "properties"
    ''' <summary>
    ''' Each setter below stores the value and repaints only when it differs from the current one.
    ''' No range checks are made, and Draw and DrawDial read the fields on every paint.
    ''' </summary>
    <DefaultValue(GetType(Color), "White"), Category("Appearance"), Description("Color of the dial")> _
    Public Property DialColor() As Color
        Get
            Return _DialColor
        End Get
        Set(ByVal Value As Color)
            If _DialColor <> Value Then
                _DialColor = Value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets the size of the face and, through smallR, largeR and largeNumberR in Draw, where the
    ''' ticks, numbers and caption are placed.
    ''' </summary>
    <DefaultValue(30), Category("Appearance"), Description("Radius of dal")> _
    Public Property DialRadius() As Integer
        Get
            Return _DialRadius
        End Get
        Set(ByVal Value As Integer)
            If _DialRadius <> Value Then
                _DialRadius = Value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Large ticks fall on values that are exact multiples of this number.
    ''' </summary>
    <DefaultValue(10), Category("Appearance"), Description("Define frequency of large ticks")> _
    Public Property LargeTickFrequency() As Integer
        Get
            Return _LargeTickFrequency
        End Get
        Set(ByVal Value As Integer)
            If _LargeTickFrequency <> Value Then
                _LargeTickFrequency = Value
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "Red"), Category("Appearance"), Description("Color of the pointer")> _
    Public Property PointerColor() As Color
        Get
            Return _PointerColor
        End Get
        Set(ByVal Value As Color)
            If _PointerColor <> Value Then
                _PointerColor = Value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets the length of the pointer line and the radius of the pointer disc. The spokes run from
    ''' this radius out to DialRadius.
    ''' </summary>
    <DefaultValue(20), Category("Appearance"), Description("Radius of slider")> _
    Public Property PointerRadius() As Integer
        Get
            Return _PointerRadius
        End Get
        Set(ByVal Value As Integer)
            If _PointerRadius <> Value Then
                _PointerRadius = Value
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(True), Category("Appearance"), Description("Indicate if the control paints dial numbers")> _
    Public Property ShowNumbers() As Boolean
        Get
            Return _ShowNumbers
        End Get
        Set(ByVal Value As Boolean)
            If _ShowNumbers <> Value Then
                _ShowNumbers = Value
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(True), Category("Appearance"), Description("Indicate if the control paints dial ticks")> _
    Public Property ShowTicks() As Boolean
        Get
            Return _ShowTicks
        End Get
        Set(ByVal Value As Boolean)
            If _ShowTicks <> Value Then
                _ShowTicks = Value
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(2), Category("Appearance"), Description("Define frequency of small ticks")> _
    Public Property SmallTickFrequency() As Integer
        Get
            Return _SmallTickFrequency
        End Get
        Set(ByVal Value As Integer)
            If _SmallTickFrequency <> Value Then
                _SmallTickFrequency = Value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The sweep in degrees from Minimum to Maximum, centred on straight up. The default of 270
    ''' leaves a 90-degree gap at the bottom.
    ''' </summary>
    <DefaultValue(270), Category("Appearance"), Description("Angle behind minimum and maximum positions")> _
    Public Property TotalAngle() As Integer
        Get
            Return _TotalAngle
        End Get
        Set(ByVal Value As Integer)
            If _TotalAngle <> Value Then
                _TotalAngle = Value
                Invalidate()
            End If
        End Set
    End Property
#End Region


End Class
