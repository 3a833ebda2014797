' An abstract base for a control holding an integer Value between Minimum and Maximum, which arrow
' keys and left-button drags can change. Subclasses enable input by returning True from Editable
' and map pixels to values in PointToValue; they may also narrow repaints in OptimizedInvalidate.
' Every change passes through the Value setter, which clamps, raises ValueChanged and
' ScaledValueChanged, and then repaints. ScaledValue and FormatValue present Value divided by
' NumberScale. BreakerPanel is a fixed-size transparent spacer panel docked right.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports System.Drawing


Public MustInherit Class ValuePresenter
    Inherits InstrumentationControl

    'Private fields
    Private dragging As Boolean

    'Default Values
    Private _Increment As Integer = 10
    Private _Maximum As Integer = 100
    Private _Minimum As Integer = 0
    Private _NumberScale As Integer = 1
    Private _Value As Integer = 0

    Protected Sub New()
        'setup default properties
        Increment = 10
        Maximum = 100
        NumberScale = 1
    End Sub


    ''' <summary>
    ''' The result is clamped by the Value setter. For example, Value 5 with Increment 10 and
    ''' Minimum 0 gives 0.
    ''' </summary>
    Private Sub DecrementValue()
        Value = Me.Value - Me.Increment
    End Sub

    Private Sub IncrementValue()
        Value = Me.Value + Me.Increment
    End Sub

    ''' <summary>
    ''' While this is False, IsInputKey, OnKeyDown, OnMouseDown, OnMouseMove and OnMouseUp do
    ''' nothing beyond the base behaviour.
    ''' </summary>
    Protected Overridable ReadOnly Property Editable() As Boolean
        Get
            Return False
        End Get
    End Property


    <Category("Behavior")> _
    <DefaultValue(10)> _
    <Description("The increment interval for keyboard controlling")> _
    Public Overridable Property Increment() As Integer
        Get
            Return _Increment
        End Get
        Set(ByVal Value As Integer)
            If Not (Increment = Value) Then
                _Increment = Value
                Invalidate()
            End If
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(100)> _
    <Description("The upper bound of the value property")> _
    Public Overridable Property Maximum() As Integer
        Get
            Return _Maximum
        End Get
        Set(ByVal Value As Integer)
            If (_Maximum <> Value) Then
                _Maximum = Value
                Invalidate()
            End If
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(0)> _
    <Description("The lower bound of the value property")> _
    Public Overridable Property Minimum() As Integer
        Get
            Return _Minimum
        End Get
        Set(ByVal Value As Integer)
            If (_Minimum <> Value) Then
                _Minimum = Value
                Invalidate()
            End If
        End Set
    End Property

    <Category("Appearance")> _
    <DefaultValue(1)> _
    Public Property NumberScale() As Integer
        Get
            Return _NumberScale
        End Get
        Set(ByVal Value As Integer)
            If (_NumberScale <> Value) Then
                _NumberScale = Value
                Invalidate()
            End If
        End Set
    End Property

    <Category("Behavior")> _
    <Description("The position of the marker with scaling")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Bindable(True)> _
    Public Property ScaledValue() As Double
        Get
            ' The / operator gives a Double, so Value 250 with NumberScale 100 reads as 2.5.
            Return (Value / NumberScale)
        End Get
        Set(ByVal Value As Double)
            ' The Double product is converted to Integer with round-half-to-even and then clamped
            ' by Value. For example, 0.125 with NumberScale 100 gives 12.5, which is stored as 12.
            Me.Value = (Value * NumberScale)
        End Set
    End Property


    <Category("Behavior")> _
    <DefaultValue(0)> _
    <Description("The position of the marker")> _
    <Bindable(True)> _
    Public Property Value() As Integer
        Get
            Return _Value
        End Get
        Set(ByVal Value As Integer)
            ' Maximum is applied first and Minimum second, so if Minimum exceeds Maximum the value
            ' ends at Minimum. With 0..100, setting 150 stores 100.
            If (Value > Maximum) Then Value = Maximum
            If (Value < Minimum) Then Value = Minimum

            ' Events and repaint happen only on an actual change. Handlers run before the repaint
            ' request, and the old value is passed so an override can redraw just the affected
            ' span.
            If (Value <> _Value) Then
                Dim oldValue As Integer = _Value
                _Value = Value
                OnValueChanged(EventArgs.Empty)
                OptimizedInvalidate(oldValue, _Value)
            End If
        End Set
    End Property

    Protected Function FormatValue(ByVal value As Integer) As String
        Dim result As String

        ' A scale of 1 keeps plain integer text. Otherwise the result is a Double, so 250 with
        ' scale 100 gives "2.5", using the current culture's decimal separator.
        If (NumberScale = 1) Then
            result = value.ToString
        Else
            result = (value / NumberScale).ToString
        End If

        Return result
    End Function

    ''' <summary>
    ''' Arrow keys normally move focus between controls. Returning True delivers them to OnKeyDown,
    ''' but only while the control is editable and enabled.
    ''' </summary>
    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        If Editable = False Then
            Return False
        End If
        If Enabled = False Then
            Return False
        End If
        Select Case (keyData)
            Case System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Right
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' The repaint lets a subclass draw or remove a focus cue, as OnLeave does on exit.
    ''' </summary>
    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        Invalidate()

        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If Editable = False Then
            Exit Sub
        End If
        If Enabled = False Then
            Exit Sub
        End If
        ' Up and Right increase the value, while Down and Left decrease it. Handled stops further
        ' processing of the key.
        Select Case (e.KeyCode)
            Case System.Windows.Forms.Keys.Left
                DecrementValue()
                e.Handled = True
            Case System.Windows.Forms.Keys.Up
                IncrementValue()
                e.Handled = True
            Case System.Windows.Forms.Keys.Right
                IncrementValue()
                e.Handled = True
            Case System.Windows.Forms.Keys.Down
                DecrementValue()
                e.Handled = True
        End Select
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        Invalidate()

        MyBase.OnLeave(e)
    End Sub


    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If Editable = False Then
            Exit Sub
        End If
        If Enabled = False Then
            Exit Sub
        End If
        If e.Button = MouseButtons.Left Then
            ' Capturing the mouse keeps move events coming after the pointer leaves the control.
            ' The value jumps straight to the clicked point, and focus is taken only when TabStop
            ' is set.
            Me.Capture = True
            dragging = True
            Value = PointToValue(New Point(e.X, e.Y))

            If TabStop Then Focus()
            Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        If Editable = False Then
            Exit Sub
        End If
        ' Values mapped from points outside the control's range are clamped by the Value setter.
        If dragging Then
            Value = PointToValue(New Point(e.X, e.Y))
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        If Editable = False Then
            Exit Sub
        End If
        If dragging Then
            ' Only a left-button release ends the drag and releases the capture.
            If (e.Button = MouseButtons.Left) Then
                Me.Capture = False
                dragging = False
                Invalidate()
            End If
        End If
    End Sub


    <Category("Action")> _
    <Description("Occurs when Value of the control changed")> _
    Public Event ValueChanged As EventHandler
    <Category("Action")> _
    <Description("Occurs when ScaledValue property of the control changed")> _
    Public Event ScaledValueChanged As EventHandler

    ''' <summary>
    ''' Both events fire together with the same arguments because ScaledValue is derived from Value.
    ''' </summary>
    Protected Overridable Sub OnValueChanged(ByVal e As EventArgs)
        RaiseEvent ValueChanged(Me, e)
        RaiseEvent ScaledValueChanged(Me, e)
    End Sub

    ''' <summary>
    ''' The default repaints the whole control regardless of which values changed.
    ''' </summary>
    Protected Overridable Sub OptimizedInvalidate(ByVal oldValue As Integer, ByVal newValue As Integer)
        Invalidate()
    End Sub

    ''' <summary>
    ''' The default maps every point to 0, which the Value setter then clamps into range.
    ''' </summary>
    Protected Overridable Function PointToValue(ByVal p As Point) As Integer
        Return 0
    End Function


End Class  'Value Presenter

<Description("Panel for in between buttons or controls")> _
<ToolboxItem(True)> _
<ToolboxItemFilter("System.Windows.Forms")> _
Public Class BreakerPanel
    Inherits System.Windows.Forms.Panel

    ''' <summary>
    ''' The panel starts as a 15 by 15 spacer.
    ''' </summary>
    Public Sub New()
        Height = 15
        Width = 15
        'BackColor is always transparent; prevents double-buffering problems
        'in most situations.
        BackColor = System.Drawing.Color.Transparent
        Try : Dock = System.Windows.Forms.DockStyle.Right : Catch ex As Exception : End Try
    End Sub

    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return System.Drawing.Color.Transparent
        End Get
        Set(ByVal value As System.Drawing.Color)
            'Ignore any changes in Backcolor -- otherwise each constructor
            'needs a designer statement to set it after the InitializeComponent.
        End Set
    End Property

End Class
