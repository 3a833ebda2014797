' A toggle button that flips between expanded and collapsed on each click and shows one of six
' images and one of two captions for its state. The mouse, keyboard and focus overrides only set
' private flags for hover, focus, a held key and a held mouse button, then call SetImage. SetImage
' picks an image from the pressed, hovered-or-focused or idle tier, crossed with the expanded
' flag, and rewrites Text. OnClick toggles the flag, clears the held flags, refreshes, and raises
' ExpandedChanged after the base Click handlers run. Setting Expanded from code refreshes the look
' but raises no event.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing


<DefaultEvent("ExpandedChanged")> _
<Description("Raises an event when the user clicks it.")> _
<ToolboxItem(True)> _
<ToolboxItemFilter("System.Windows.Forms")> _
Public Class ChevronButton

    Public Sub New()
        InitializeComponent()
        'set layout
        Image = My.Resources.ChevronMore
        SetImage()
    End Sub

    Private Sub SetImage()
        'select image
        If Me.isPressed Then
            ' Pressed takes priority over hover and focus. IIf evaluates both resource arguments
            ' before it chooses one.
            Me.Image = IIf(_expanded, My.Resources.ChevronLessPressed, My.Resources.ChevronMorePressed)
        ElseIf isHovered OrElse isFocused Then
            Me.Image = IIf(_expanded, My.Resources.ChevronLessHovered, My.Resources.ChevronMoreHovered)
        Else
            Me.Image = IIf(_expanded, My.Resources.ChevronLess, My.Resources.ChevronMore)
        End If

        ' Text is rewritten on every call, and the TextExpanded and TextCollapsed setters call
        ' this too, so an edit to either shows at once.
        If _expanded Then
            Me.Text = Me.TextExpanded
        Else
            Me.Text = Me.TextCollapsed
        End If
    End Sub


    Private isHovered As Boolean = False
    Private isFocused As Boolean = False
    Private isFocusedByKey As Boolean = False
    Private isKeyDown As Boolean = False
    Private isMouseDown As Boolean = False

    ''' <summary>
    ''' A held Space key counts wherever the pointer is. A held mouse button counts only while the
    ''' pointer is over the control, so dragging out during a press shows the unpressed image.
    ''' </summary>
    Private ReadOnly Property isPressed() As Boolean
        Get
            Return isKeyDown OrElse (isMouseDown AndAlso isHovered)
        End Get
    End Property

    Private _expanded As Boolean = False
    <Browsable(True)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <[ReadOnly](False)> _
    <Category("Appearance"), Description("Determines whether the control is expanded or collapsed")> _
    Public Property Expanded() As Boolean
        Get
            Return _expanded
        End Get
        Set(ByVal Value As Boolean)
            ' The look only refreshes on a real change, and ExpandedChanged is raised only by
            ' OnClick.
            If _expanded <> Value Then
                _expanded = Value
                SetImage()
            End If
        End Set
    End Property

    <Browsable(False)> _
    <[ReadOnly](True)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides ReadOnly Property Focused() As Boolean
        Get
            Return False
        End Get
    End Property

    <Browsable(False)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' The ampersand marks the access-key letter in Windows Forms text.
    ''' </summary>
    Private _TextExpanded As String = "Hide &details"
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Browsable(True)> _
    <Category("Appearance")> _
    <[ReadOnly](False)> _
    <Description("Text to display when expanded")> _
    Public Property TextExpanded() As String
        Get
            Return Me._TextExpanded
        End Get
        Set(ByVal Value As String)
            Me._TextExpanded = Value
            SetImage()
        End Set
    End Property

    Private _TextCollapsed As String = "Show &details"
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Browsable(True)> _
    <Category("Appearance")> _
    <[ReadOnly](False)> _
    <Description("Text to display when collapsed")> _
    Public Property TextCollapsed() As String
        Get
            Return Me._TextCollapsed
        End Get
        Set(ByVal Value As String)
            Me._TextCollapsed = Value
            SetImage()
        End Set
    End Property

    <Category("Events")> _
    <Description("Occured when the user expands or contracts the chevron")> _
    Public Event ExpandedChanged(ByVal sender As Object, ByVal e As EventArgs)


    ''' <summary>
    ''' The held flags are cleared first so that SetImage shows the new state's unpressed image. The
    ''' base OnClick raises Click before ExpandedChanged, so Click handlers already see the toggled
    ''' Expanded value.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        isKeyDown = False
        isMouseDown = False

        _expanded = Not _expanded
        SetImage()
        MyBase.OnClick(e)

        RaiseEvent ExpandedChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Focus gives the same image as hovering.
    ''' </summary>
    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        isFocused = True
        isFocusedByKey = True
        SetImage()
        MyBase.OnEnter(e)
    End Sub

    ''' <summary>
    ''' All held flags are reset so that a key or button still down when focus moves away does not
    ''' leave the control drawn pressed.
    ''' </summary>
    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        MyBase.OnLeave(e)
        isFocused = False
        isFocusedByKey = False
        isKeyDown = False
        isMouseDown = False
        SetImage()
    End Sub

    ''' <summary>
    ''' Only Space drives the pressed look; other keys pass straight to the base class.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal kevent As KeyEventArgs)
        If kevent.KeyCode = Keys.Space Then
            isKeyDown = True
            SetImage()
        End If
        MyBase.OnKeyDown(kevent)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal kevent As KeyEventArgs)
        ' Only a Space press that began on this control is released here.
        If (isKeyDown) AndAlso (kevent.KeyCode = Keys.Space) Then
            isKeyDown = False
            SetImage()
        End If
        MyBase.OnKeyUp(kevent)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal mevent As MouseEventArgs)
        ' Only the left button counts, and a repeat press while one is already held is ignored.
        If (Not isMouseDown) AndAlso (mevent.Button = MouseButtons.Left) Then
            isMouseDown = True
            isFocusedByKey = False
            SetImage()
        End If
        MyBase.OnMouseDown(mevent)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal mevent As MouseEventArgs)
        If isMouseDown Then
            isMouseDown = False
            SetImage()
        End If
        MyBase.OnMouseUp(mevent)
    End Sub


    Protected Overrides Sub OnMouseMove(ByVal mevent As MouseEventArgs)
        MyBase.OnMouseMove(mevent)
        'detects when the mouse moves outside of the control at MouseDown
        If (mevent.Button <> MouseButtons.None) Then
            If (Not Me.ClientRectangle.Contains(mevent.X, mevent.Y)) Then
                If (Me.isHovered = True) Then
                    Me.isHovered = False
                    SetImage()
                End If
            Else
                If (Me.isHovered = False) Then
                    Me.isHovered = True
                    SetImage()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The image updates before the base event reaches handlers.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        Me.isHovered = True
        SetImage()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        Me.isHovered = False
        SetImage()
        MyBase.OnMouseLeave(e)
    End Sub

End Class
