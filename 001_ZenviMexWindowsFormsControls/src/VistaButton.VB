Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles

<ToolboxItem(True)> _
<ToolboxItemFilter("System.Windows.Forms")> _
Public Class VistaButton
    Inherits Button


    Private state As PushButtonState = PushButtonState.Normal
    Private _focused As Boolean = False

    <Description("Click [...] to show the About Dialog"), _
    EditorBrowsable(ComponentModel.EditorBrowsableState.Never), _
    Editor(GetType(AboutBoxEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public ReadOnly Property About() As String
        Get
            Return "Version " & My.Application.Info.Version.ToString & ". " & My.Application.Info.Copyright
        End Get

    End Property

    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never), Browsable(False)> _
    Public Overrides Property TextAlign() As System.Drawing.ContentAlignment
        Get
            Return _TextAlign
        End Get
        Set(ByVal value As System.Drawing.ContentAlignment)
            _TextAlign = value
        End Set
    End Property
    Private _TextAlign As ContentAlignment = Drawing.ContentAlignment.MiddleCenter

    Sub New()
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, False)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.Size = New Size(100, 40)
        Me.Location = New Point(50, 50)
        Me.Font = SystemFonts.IconTitleFont
        Try
            Me.BackColor = Parent.BackColor
            If Parent.GetType Is GetType(VistaGradientPanel) Then Me.BackColor = VistaColors.PanelBackColor
        Catch ex As Exception

        End Try
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        If e.ClipRectangle.Height < 1 Then Return
        With e.Graphics
            .SmoothingMode = SmoothingMode.AntiAlias
            .InterpolationMode = InterpolationMode.Bicubic
            If Enabled = False Then
                VistaColors.DrawButtonCustom(e.Graphics, ClientRectangle, Text, Font, Me._TextAlign, _focused, PushButtonState.Disabled, Nothing, Me)
            Else
                VistaColors.DrawButtonCustom(e.Graphics, ClientRectangle, Text, Font, Me._TextAlign, _focused, state, Nothing, Me)
            End If
        End With
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        With Me
            If Enabled = True Then .state = PushButtonState.Pressed
        End With
        Invalidate()
    End Sub
    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)
        With Me
            If Enabled = True Then .state = PushButtonState.Hot
        End With
        Invalidate()
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        With Me
            If Enabled = True Then .state = PushButtonState.Normal
        End With
        Invalidate()
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        Me.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        If (e.Button And Windows.Forms.MouseButtons.Left) = Windows.Forms.MouseButtons.Left And Not ClientRectangle.Contains(e.Location) And state = PushButtonState.Pressed Then
            OnMouseLeave(e)
        End If
    End Sub
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        _focused = True
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        _focused = False
        Me.Invalidate()
    End Sub

End Class
