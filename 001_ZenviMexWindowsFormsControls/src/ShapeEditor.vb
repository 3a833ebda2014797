' Builds GDI+ outlines for each ShapeKinds value inside a given rectangle and uses them to paint a
' small preview of a ShapeKinds value. ShapeEditor.PaintValue fills the bounds black, insets them
' by one pixel, and asks ShapeGenerator.GenerateShape for a path. For block arrow kinds,
' GenerateShape gets the polygon points from Arrow or RectArrow. It then fills the path yellow and
' disposes it. No state is shared: every shape is computed only from the kind and the rectangle
' passed in.
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

''' <summary>
''' The private constructor keeps callers from creating instances, so the class is used only through
''' its Shared members.
''' </summary>
Friend Class ShapeGenerator
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns the seven corner points of a block arrow with a narrow shaft. The shaft keeps the
    ''' middle 40% of the cross-axis, leaving 30% on each side, and the head is altLow long.
    ''' Example, UpArrow in (0,0,20,40): delta is 6 and altLow is 10, so the shaft runs from x=6 to
    ''' x=14 between y=40 and y=10, the head spans x=0 to x=20 at y=10, and the tip is at (10,0).
    ''' </summary>
    Private Shared Function Arrow( _
    ByVal rectangle As Rectangle, _
    ByVal shape As ShapeKinds) As PointF()
        ' For all the vertical arrows
        Dim rect As RectangleF = rectangle
        If shape = ShapeKinds.UpArrow OrElse shape = ShapeKinds.DownArrow Then
            Dim delta As Single
            delta = rect.Width * 0.3F
            Dim altLow As Single
            ' Taking the smaller half-side keeps the head from growing past half the rectangle's
            ' length, and keeps it proportionate when the rectangle is very wide.
            altLow = Math.Min(rect.Height / 2F, rect.Width / 2F)
            If shape = ShapeKinds.UpArrow Then
                ' Up Arrow
                Return New PointF() { _
                    New PointF(rect.X + delta, rect.Y + rect.Height), _
                    New PointF(rect.X + rect.Width - delta, _
                    rect.Y + rect.Height), _
                    New PointF(rect.X + rect.Width - delta, rect.Y + altLow), _
                    New PointF(rect.X + rect.Width, rect.Y + altLow), _
                    New PointF(rect.X + rect.Width / 2F, rect.Y), _
                    New PointF(rect.X, rect.Y + altLow), _
                    New PointF(rect.X + delta, rect.Y + altLow) _
                }
            Else
                ' Down Arrow
                Return New PointF() { _
                    New PointF(rect.X + delta, rect.Y), _
                    New PointF(rect.X + rect.Width - delta, rect.Y), _
                    New PointF(rect.X + rect.Width - delta, _
                    rect.Y + rect.Height - altLow), _
                    New PointF(rect.X + rect.Width, rect.Y + rect.Height - altLow), _
                    New PointF(rect.X + rect.Width / 2F, rect.Y + rect.Height), _
                    New PointF(rect.X, rect.Y + rect.Height - altLow), _
                    New PointF(rect.X + delta, rect.Y + rect.Height - altLow) _
                }
            End If
        ElseIf shape = ShapeKinds.LeftArrow OrElse _
            shape = ShapeKinds.RightArrow Then
            Dim delta As Single
            ' For horizontal arrows the shaft inset is taken from the height, because the shaft's
            ' thickness now runs vertically.
            delta = rect.Height * 0.3F
            Dim altLow As Single
            altLow = Math.Min(rect.Height / 2F, rect.Width / 2F)
            If shape = ShapeKinds.LeftArrow Then
                ' Left Arrow
                Return New PointF() { _
                    New PointF(rect.X + rect.Width, rect.Y + delta), _
                    New PointF(rect.X + rect.Width, rect.Y + rect.Height - delta), _
                    New PointF(rect.X + altLow, rect.Y + rect.Height - delta), _
                    New PointF(rect.X + altLow, rect.Y + rect.Height), _
                    New PointF(rect.X, rect.Y + rect.Height / 2F), _
                    New PointF(rect.X + altLow, rect.Y), _
                    New PointF(rect.X + altLow, rect.Y + delta) _
                }
            Else
                ' Right Arrow
                Return New PointF() { _
                    New PointF(rect.X, rect.Y + delta), _
                    New PointF(rect.X, rect.Y + rect.Height - delta), _
                    New PointF(rect.X + rect.Width - altLow, _
                    rect.Y + rect.Height - delta), _
                    New PointF(rect.X + rect.Width - altLow, rect.Y + rect.Height), _
                    New PointF(rect.X + rect.Width, rect.Y + rect.Height / 2F), _
                    New PointF(rect.X + rect.Width - altLow, rect.Y), _
                    New PointF(rect.X + rect.Width - altLow, rect.Y + delta) _
                }
            End If
        End If

        ' Reached only for kinds that are not one of the four arrows, and GenerateShape never
        ' sends those here.
        Return New PointF() {}
    End Function

    ''' <summary>
    ''' Returns a new GraphicsPath that the caller owns and must dispose. A kind that matches no
    ''' branch gives an empty path, which fills nothing.
    ''' </summary>
    Public Shared Function GenerateShape( _
    ByVal shape As ShapeKinds, _
    ByVal rectangle As Rectangle) As GraphicsPath
        ' Converting to RectangleF keeps fractional results from the halving and scaling below
        ' instead of truncating them to integers.
        Dim rect As RectangleF = rectangle
        Dim path As New GraphicsPath()

        If shape = ShapeKinds.Rectangle Then
            path.AddRectangle(rectangle)
        ElseIf shape = ShapeKinds.RoundedRectangle Then
            Dim curve As Single
            ' The corner radius is one fifth of the shorter side. Each arc is drawn in a 2*curve
            ' square, for example a 50x20 rectangle gives curve 4 and 8x8 arc boxes. The figure is
            ' traced clockwise from the top edge, so each arc starts where the previous straight
            ' line ended.
            curve = Math.Min(rect.Height / 5F, rect.Width / 5F)
            path.StartFigure()
            path.AddLine(rect.Left + curve, rect.Top, rect.Right - curve, rect.Top)
            path.AddArc(rect.Right - 2F * curve, rect.Top, _
                2F * curve, 2F * curve, -90, 90)
            path.AddLine(rect.Right, rect.Top + curve, _
                rect.Right, rect.Bottom - curve)
            path.AddArc(rect.Right - 2F * curve, _
                rect.Bottom - 2F * curve, 2F * curve, _
                2F * curve, 0, 90)
            path.AddLine(rect.Right - curve, rect.Bottom, _
                rect.Left + curve, rect.Bottom)
            path.AddArc(rect.Left, rect.Bottom - 2F * curve, _
                2F * curve, 2F * curve, 90, 90)
            path.AddLine(rect.Left, rect.Bottom - curve, _
                rect.Left, rect.Top + curve)
            path.AddArc(rect.Left, rect.Top, 2F * curve, _
                2F * curve, 180, 90)
            path.CloseFigure()
        ElseIf shape = ShapeKinds.Ellipse Then
            ' Ellipse
            path.AddEllipse(rectangle)
        ElseIf shape = ShapeKinds.Diamond Then
            ' Diamond
            path.StartFigure()
            ' The four vertices are the midpoints of the rectangle's edges, going
            ' counter-clockwise from the top.
            Dim points As PointF() = _
                New PointF() { _
                New PointF(rect.X + rect.Width / 2F, rect.Y), _
                New PointF(rect.X, rect.Y + rect.Height / 2F), _
                New PointF(rect.X + rect.Width / 2F, rect.Y + rect.Height), _
                New PointF(rect.X + rect.Width, rect.Y + rect.Height / 2F) _
            }
            path.AddLines(points)
            path.CloseFigure()
        ElseIf shape = ShapeKinds.UpArrow OrElse _
            shape = ShapeKinds.DownArrow OrElse _
            shape = ShapeKinds.LeftArrow OrElse _
            shape = ShapeKinds.RightArrow Then
            path.StartFigure()
            ' CloseFigure adds the last edge back to the first point, so the point lists do not
            ' repeat their starting point.
            path.AddLines(Arrow(rectangle, shape))
            path.CloseFigure()
        ElseIf shape = ShapeKinds.UpRectArrow OrElse _
            shape = ShapeKinds.DownRectArrow OrElse _
            shape = ShapeKinds.LeftRectArrow OrElse _
            shape = ShapeKinds.RightRectArrow Then
            path.StartFigure()
            ' Same pattern as the arrows above, but the points come from RectArrow, whose shaft is
            ' as wide as the rectangle.
            path.AddLines(RectArrow(rectangle, shape))
            path.CloseFigure()
        ElseIf shape = ShapeKinds.UpTriangle Then
            path.StartFigure()
            ' The apex sits at the middle of the top edge and the base spans the full bottom edge.
            ' The three other triangle kinds below mirror this along the matching edge.
            Dim points As PointF() = _
                New PointF() { _
                New PointF(rect.X, rect.Y + rect.Height), _
                New PointF(rect.X + rect.Width, rect.Y + rect.Height), _
                New PointF(rect.X + rect.Width / 2F, rect.Y) _
            }
            path.AddLines(points)
            path.CloseFigure()
        ElseIf shape = ShapeKinds.DownTriangle Then
            path.StartFigure()
            Dim points As PointF() = _
                New PointF() { _
                New PointF(rect.X, rect.Y), _
                New PointF(rect.X + rect.Width, rect.Y), _
                New PointF(rect.X + rect.Width / 2F, rect.Y + rect.Height) _
            }
            path.AddLines(points)
            path.CloseFigure()
        ElseIf shape = ShapeKinds.LeftTriangle Then
            path.StartFigure()
            Dim points As PointF() = _
                New PointF() { _
                New PointF(rect.X + rect.Width, rect.Y), _
                New PointF(rect.X + rect.Width, rect.Y + rect.Height), _
                New PointF(rect.X, rect.Y + rect.Height / 2F) _
            }
            path.AddLines(points)
            path.CloseFigure()
        ElseIf shape = ShapeKinds.RightTriangle Then
            path.StartFigure()
            Dim points As PointF() = _
                New PointF() { _
                New PointF(rect.X, rect.Y), _
                New PointF(rect.X, rect.Y + rect.Height), _
                New PointF(rect.X + rect.Width, rect.Y + rect.Height / 2F) _
            }
            path.AddLines(points)
            path.CloseFigure()
        ElseIf shape = ShapeKinds.Octagon Then
            ' Each corner is cut 30% of the width along the horizontal edges and 30% of the height
            ' along the vertical ones, so t marks where the cut starts on the far side. Example,
            ' 100x50: the top edge runs from x=30 to x=70 and the right edge from y=15 to y=35.
            Dim s As Single
            s = 0.3F

            Dim t As Single
            t = 1F - s

            path.StartFigure()
            Dim points As PointF() = _
                New PointF() { _
                New PointF(rect.X + rect.Width * s, rect.Y), _
                New PointF(rect.X + rect.Width * t, rect.Y), _
                New PointF(rect.X + rect.Width, rect.Y + rect.Height * s), _
                New PointF(rect.X + rect.Width, rect.Y + rect.Height * t), _
                New PointF(rect.X + rect.Width * t, rect.Y + rect.Height), _
                New PointF(rect.X + rect.Width * s, rect.Y + rect.Height), _
                New PointF(rect.X, rect.Y + rect.Height * t), _
                New PointF(rect.X, rect.Y + rect.Height * s) _
            }
            path.AddLines(points)
            path.CloseFigure()
        ElseIf shape = ShapeKinds.Parallelogram Then
            Dim curve As Single
            ' The slant offset is one third of the shorter side. The top edge is shifted right by
            ' that amount and the bottom edge is pulled in from the right, so both edges keep the
            ' same length.
            curve = Math.Min(rect.Height / 3F, rect.Width / 3F)
            path.StartFigure()
            Dim points As PointF() = _
                New PointF() {New PointF(rect.Left + curve, rect.Top), _
                New PointF(rect.Right, rect.Top), _
                New PointF(rect.Right - curve, rect.Bottom), _
                New PointF(rect.Left, rect.Bottom) _
            }
            path.AddLines(points)
            path.CloseFigure()
        End If

        ' An unmatched kind reaches this line with an empty path.
        Return path
    End Function

    ''' <summary>
    ''' Returns the five points of an arrow whose body fills the whole cross-axis: a rectangle
    ''' capped by a triangular head of length altLow. Example, RightRectArrow in (0,0,40,20): altLow
    ''' is 10, the body runs from x=0 to x=30, and the tip is at (40,10).
    ''' </summary>
    Private Shared Function RectArrow( _
        ByVal rectangle As Rectangle, _
        ByVal shape As ShapeKinds) As PointF()
        Dim rect As RectangleF = rectangle
        If shape = ShapeKinds.UpRectArrow Then
            ' Up RectArrow
            Dim altLow As Single
            ' As in Arrow, the head length is capped at half of the shorter side.
            altLow = Math.Min(rect.Height / 2F, rect.Width / 2F)
            Return New PointF() { _
                New PointF(rect.X, rect.Y + rect.Height), _
                New PointF(rect.X + rect.Width, rect.Y + rect.Height), _
                New PointF(rect.X + rect.Width, rect.Y + altLow), _
                New PointF(rect.X + rect.Width / 2F, rect.Y), _
                New PointF(rect.X, rect.Y + altLow) _
            }
        ElseIf shape = ShapeKinds.DownRectArrow Then
            ' Down RectArrow
            Dim altLow As Single
            altLow = Math.Min(rect.Height / 2F, rect.Width / 2F)
            Return New PointF() { _
                New PointF(rect.X, rect.Y), _
                New PointF(rect.X + rect.Width, rect.Y), _
                New PointF(rect.X + rect.Width, rect.Y + rect.Height - altLow), _
                New PointF(rect.X + rect.Width / 2F, rect.Y + rect.Height), _
                New PointF(rect.X, rect.Y + rect.Height - altLow) _
            }
        ElseIf shape = ShapeKinds.LeftRectArrow Then
            ' Left RectArrow
            Dim altLow As Single
            altLow = Math.Min(rect.Height / 2F, rect.Width / 2F)
            Return New PointF() { _
                New PointF(rect.X + rect.Width, rect.Y), _
                New PointF(rect.X + rect.Width, rect.Y + rect.Height), _
                New PointF(rect.X + altLow, rect.Y + rect.Height), _
                New PointF(rect.X, rect.Y + rect.Height / 2F), _
                New PointF(rect.X + altLow, rect.Y) _
            }
        ElseIf shape = ShapeKinds.RightRectArrow Then
            ' Right RectArrow
            Dim altLow As Single
            altLow = Math.Min(rect.Height / 2F, rect.Width / 2F)
            Return New PointF() { _
                New PointF(rect.X, rect.Y), _
                New PointF(rect.X, rect.Y + rect.Height), _
                New PointF(rect.X + rect.Width - altLow, rect.Y + rect.Height), _
                New PointF(rect.X + rect.Width, rect.Y + rect.Height / 2F), _
                New PointF(rect.X + rect.Width - altLow, rect.Y) _
            }
        End If

        ' GenerateShape calls this only for the four RectArrow kinds, so this line is not reached
        ' from that path.
        Return Nothing
    End Function
End Class

''' <summary>
''' A design-time type editor that shows a thumbnail of a ShapeKinds value instead of offering an
''' editing UI.
''' </summary>
Public Class ShapeEditor
    Inherits UITypeEditor
    Public Sub New()
    End Sub

    Public Overrides Function GetPaintValueSupported( _
    ByVal context As ITypeDescriptorContext) As Boolean
        ' Returning True makes the property grid call PaintValue for every value it displays,
        ' whatever the context.
        Return True
    End Function

    Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
        Dim rect As Rectangle = e.Bounds
        ' The black fill covers the full bounds. After the one-pixel inset below, the remaining
        ' black ring acts as a frame around the shape.
        e.Graphics.FillRectangle(Brushes.Black, rect)

        ' Shrinking by one pixel on each side, for example 20x14 at (1,1) becoming 18x12 at (2,2),
        ' keeps the yellow shape inside the black frame.
        rect.X += 1
        rect.Y += 1
        rect.Width -= 2
        rect.Height -= 2

        ' The value is unboxed straight to ShapeKinds, so any value that cannot convert to that
        ' enum throws here.
        Dim shape As ShapeKinds = CType(e.Value, ShapeKinds)
        Dim path As GraphicsPath = ShapeGenerator.GenerateShape(shape, rect)

        e.Graphics.FillPath(Brushes.Yellow, path)
        ' GenerateShape creates a new path on each paint, so it is disposed right after filling to
        ' release its GDI+ handle.
        path.Dispose()
    End Sub
End Class
