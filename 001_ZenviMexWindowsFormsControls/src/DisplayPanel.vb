' A container panel that paints its Bevel around the display area on every paint and fully
' repaints on resize, so the bevel follows the control's size. In the designer the Bevel is
' serialized by content, and assigning a new Bevel triggers a repaint.
Imports System.ComponentModel

<ToolboxItemAttribute(True), ToolboxBitmapAttribute(GetType(ZenviMex.WindowsForms.Controls.DisplayPanel)), ToolboxItemFilterAttribute("System.Windows.Forms")> _
Public Class DisplayPanel
    Inherits ContainerControl

#Region "Control state members"
    ' Exposed extender properties
    Dim _Bevel As New Bevel(BevelStyle.None, False, False)
#End Region

#Region "Paint methods"
    Private Sub DrawBevel(ByVal g As Graphics, ByVal r As Rectangle)
        Dim r2 As Rectangle = Me.DisplayRectangle
        ' Shrinks the width and height by one pixel, so the rectangle's right and bottom edges are
        ' the last pixels inside the display area.
        r2.Size = r2.Size - New Size(1, 1)

        Me.Bevel.Draw(g, r2)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        DrawBevel(e.Graphics, e.ClipRectangle)
    End Sub
#End Region

#Region "Miscelaneous methods"
    Public Sub New()

        MyBase.New()
        ' ResizeRedraw invalidates the whole control on resize. Without it, only newly exposed
        ' areas would repaint and the old bevel edges would remain.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub
#End Region

#Region "Control state properties"
    <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content), Category("Appearance"), Description("Control's Bevel")> _
    Public Property Bevel() As Bevel
        Get
            Return _Bevel
        End Get
        Set(ByVal value As Bevel)
            _Bevel = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid and from code completion. The value is still passed through to
    ''' the base.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
        End Set
    End Property
#End Region

End Class
