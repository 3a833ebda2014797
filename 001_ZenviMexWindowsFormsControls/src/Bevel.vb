Imports System.ComponentModel

''' <summary>
''' A border drawn in one of the BevelStyle looks. Inverted swaps the light and dark edges, so a
''' raised bevel looks lowered. Soft draws the edges in ControlLight and ControlDark instead of
''' ControlLightLight and ControlDarkDark.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class Bevel

    Public Sub New(ByVal style As BevelStyle, ByVal inverted As Boolean, ByVal soft As Boolean)
        Me.Style = style
        Me.Inverted = inverted
        Me.Soft = soft
    End Sub

    Public Property Style() As BevelStyle
    Public Property Inverted() As Boolean
    Public Property Soft() As Boolean

    ''' <summary>
    ''' Draws the bevel on the edge of r; the double and frame styles add a second edge one pixel
    ''' inside it, and Double draws its second line two pixels inside.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal r As Rectangle)
        Dim light As Color = If(Soft, SystemColors.ControlLight, SystemColors.ControlLightLight)
        Dim dark As Color = If(Soft, SystemColors.ControlDark, SystemColors.ControlDarkDark)
        If Inverted Then
            Dim swap As Color = light
            light = dark
            dark = swap
        End If
        Dim frame As Color = SystemColors.WindowFrame
        Dim inner As Rectangle = Rectangle.Inflate(r, -1, -1)

        Select Case Style
            Case BevelStyle.Flat
                DrawEdge(g, r, dark, dark)
            Case BevelStyle.Single
                DrawEdge(g, r, frame, frame)
            Case BevelStyle.Double
                DrawEdge(g, r, frame, frame)
                DrawEdge(g, Rectangle.Inflate(r, -2, -2), frame, frame)
            Case BevelStyle.Raised
                DrawEdge(g, r, light, dark)
            Case BevelStyle.Lowered
                DrawEdge(g, r, dark, light)
            Case BevelStyle.DoubleRaised
                DrawEdge(g, r, light, dark)
                DrawEdge(g, inner, light, dark)
            Case BevelStyle.DoubleLowered
                DrawEdge(g, r, dark, light)
                DrawEdge(g, inner, dark, light)
            Case BevelStyle.FrameRaised
                DrawEdge(g, r, light, dark)
                DrawEdge(g, inner, dark, light)
            Case BevelStyle.FrameLowered
                DrawEdge(g, r, dark, light)
                DrawEdge(g, inner, light, dark)
        End Select
    End Sub

    ''' <summary>
    ''' Draws the left and top sides of r in topLeft and the right and bottom sides in bottomRight.
    ''' </summary>
    Private Shared Sub DrawEdge(ByVal g As Graphics, ByVal r As Rectangle, ByVal topLeft As Color, ByVal bottomRight As Color)
        Using pen As New Pen(topLeft)
            g.DrawLine(pen, r.Left, r.Bottom, r.Left, r.Top)
            g.DrawLine(pen, r.Left, r.Top, r.Right, r.Top)
        End Using
        Using pen As New Pen(bottomRight)
            g.DrawLine(pen, r.Right, r.Top, r.Right, r.Bottom)
            g.DrawLine(pen, r.Right, r.Bottom, r.Left, r.Bottom)
        End Using
    End Sub
End Class
