' Adds a draggable knob to the level bar. After the inherited bar is painted, Draw maps Value onto
' TrackRectangle and draws a 10-pixel bevelled knob centred there; the knob's inset is lit in
' ActiveLedColor while the control has mouse capture. PointToValue is the inverse mapping, turning
' a point on the track back into a value kept within Minimum..Maximum. The track is the work
' rectangle shortened by 5 pixels at each end along the bar's axis, so the knob stays inside the
' control at both extremes.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

''' <summary>
''' Represents a 3D [interactive] level bar control.
''' </summary>
<DefaultEvent("ValueChanged")>
<DefaultProperty("Value")>
<ToolboxItemFilter("System.Windows.Forms")>
<ToolboxItem(True)>
<ToolboxBitmap(GetType(LevelSlider))>
Public Class LevelSlider
    Inherits LevelBar

#Region "Fields"

    Private _ActiveLedColor As Color = Color.LightGreen
    Private _InactiveLedColor As Color = Color.Green

#End Region

#Region "Constructor(s)"

    ''' <summary>
    ''' Initialize the control.
    ''' </summary>
    Public Sub New()

        ' These equal the values LevelBar's constructor has already set, so the setters do
        ' nothing; Orientation stays Vertical from the base constructor.
        EndColor = Color.Red
        LedHeight = 3
        MiddleColor = Color.Yellow
        StartColor = Color.Lime
    End Sub

#End Region

#Region "Methods"

    Private Sub DrawSlider(g As Graphics, p As Point)

        Dim work As Rectangle = WorkRectangle
        Dim slider As Rectangle
        If Orientation = Orientation.Vertical Then
            ' The knob is 10 pixels thick along the axis and spans the full work rectangle across
            ' it, centred on p.
            slider = New Rectangle(work.X, p.Y - 5, work.Width, 10)
        Else

            slider = New Rectangle(p.X - 5, work.Y, 10, work.Height)
        End If

        Dim tl As Point = slider.Location
        Dim br As Point = slider.Location + slider.Size
        ' System pens are shared and are not disposed, unlike the gradient brush created for each
        ' call.
        Dim light As Pen = SystemPens.ControlLightLight
        Dim dark As Pen = SystemPens.ControlDark
        Dim lightGray As Brush = New LinearGradientBrush(slider, Color.White, Color.Gray, LinearGradientMode.Horizontal)
        g.FillRectangle(lightGray, slider)
        lightGray.Dispose()
        ' Light top and left edges with dark bottom and right edges give the knob a raised look.
        g.DrawLine(light, tl.X, tl.Y, tl.X, br.Y)
        g.DrawLine(light, tl.X, tl.Y, br.X, tl.Y)
        g.DrawLine(dark, tl.X, br.Y, br.X, br.Y)
        g.DrawLine(dark, br.X, tl.Y, br.X, br.Y)

        Dim hole As Brush
        ' Capture is true while the control holds the mouse, so the inset lights up during a drag.
        If Me.Capture Then
            hole = New SolidBrush(Me.ActiveLedColor)
        Else
            hole = New SolidBrush(Me.InactiveLedColor)
        End If

        Dim rect As Rectangle = slider
        ' The inset leaves a 3-pixel rim, giving a 4-pixel-thick centre in a 10-pixel knob.
        rect.Inflate(-3, -3)
        g.FillRectangle(hole, rect)
        hole.Dispose()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Gets or sets the active led color.
    ''' </summary>
    <Description("Active led color")>
    <Category("Appearance")>
    <DefaultValue(GetType(Color), "LightGreen")>
    Public Property ActiveLedColor As Color
        Get
            Return _ActiveLedColor
        End Get
        Set(value As Color)

            If value <> _ActiveLedColor Then
                _ActiveLedColor = value
                Invalidate()
            End If

        End Set
    End Property

    Protected Overrides ReadOnly Property Editable As Boolean
        Get
            Return True
        End Get

    End Property

    ''' <summary>
    ''' Gets or sets the inactive led color.
    ''' </summary>
    <Description("Inactive led color")>
    <Category("Appearance")>
    <DefaultValue(GetType(Color), "Green")>
    Public Property InactiveLedColor As Color
        Get
            Return _InactiveLedColor
        End Get
        Set(value As Color)

            If value <> _InactiveLedColor Then
                _InactiveLedColor = value
                Invalidate()
            End If

        End Set
    End Property

    Private ReadOnly Property TrackRectangle As Rectangle

        Get
            ' A 128-pixel vertical work area gives a 118-pixel track starting 5 pixels down.
            Dim r As Rectangle = WorkRectangle
            If Orientation = Orientation.Vertical Then
                r.Y += 5
                r.Height -= 10
                Return r
            End If
            r.X += 5
            r.Width -= 10
            Return r
        End Get
    End Property

#End Region
#Region "Overrides"

    Protected Overrides Sub Draw(g As Graphics,
                                 r As Rectangle)
        MyBase.Draw(g, r)
        Dim track As Rectangle = Me.TrackRectangle
        Dim ratio As Single = CSng(Value - Minimum) / CSng(Maximum - Minimum)
        Dim sliderPosition As Point
        If Orientation = Orientation.Vertical Then
            ' Positions run up from the track bottom. Minimum 0, Maximum 100 and Value 25 on a
            ' 118-pixel track give back = CInt(29.5) = 30 (ties round to even), so the knob centre
            ' is 30 pixels above the bottom.
            Dim back As Integer = CInt(ratio * track.Height)
            sliderPosition = New Point(CInt(track.X + track.Width / 2),
                track.Y + track.Height - back)
        Else
            Dim back As Integer = CInt(ratio * track.Width)
            sliderPosition = New Point(track.X + back,
                CInt(track.Y + track.Height / 2))
        End If
        DrawSlider(g, sliderPosition)
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
    End Sub

    ''' <summary>
    ''' Points past either end return Minimum or Maximum. Otherwise the ratio is the distance from
    ''' the bottom (vertical) or from the left (horizontal) over the track length. A track at Y = 5
    ''' with height 118 has Bottom 123, so p.Y = 64 gives 59 / 118 = 0.5, which is 50 for the range
    ''' 0..100.
    ''' </summary>
    Protected Overrides Function PointToValue(p As Point) As Integer
        Dim work As Rectangle = Me.TrackRectangle
        Dim ratio As Double
        If Orientation = Orientation.Vertical Then
            If p.Y >= work.Bottom Then
                Return Me.Minimum
            End If
            If p.Y <= work.Top Then
                Return Me.Maximum
            End If
            ratio = CDbl(work.Y + work.Height - p.Y) / CDbl(work.Height)
        Else
            If p.X <= work.Left Then
                Return Me.Minimum
            End If
            If p.X >= work.Right Then
                Return Me.Maximum
            End If
            ratio = CSng(p.X - work.X) / CSng(work.Width)
        End If
        ' Past the end checks the ratio lies between 0 and 1, so the rounded result stays within
        ' Minimum..Maximum.
        Return CInt(ratio * (Maximum - Minimum)) + Minimum
    End Function
#End Region
End Class
