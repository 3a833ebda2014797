''' <summary>
''' Base of the instrument controls: a double-buffered, user-painted control that paints through
''' Draw. Subclasses override Draw, call MyBase.Draw for the background and then draw their
''' instrument inside WorkRectangle.
''' </summary>
Public MustInherit Class InstrumentationControl
    Inherits Control

    Protected Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    ''' <summary>
    ''' The area the instrument is drawn in, which is the whole client area.
    ''' </summary>
    Protected ReadOnly Property WorkRectangle() As Rectangle
        Get
            Return ClientRectangle
        End Get
    End Property

    ''' <summary>
    ''' Fills r with BackColor.
    ''' </summary>
    Protected Overridable Sub Draw(ByVal g As Graphics, ByVal r As Rectangle)
        Using brush As New SolidBrush(BackColor)
            g.FillRectangle(brush, r)
        End Using
    End Sub

    ''' <summary>
    ''' Draws the whole control, then raises Paint so handlers can draw on top.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Draw(e.Graphics, ClientRectangle)
        MyBase.OnPaint(e)
    End Sub
End Class
