''' <summary>
''' What the tests share: the settings folder the Framework writes to, and the paint and input
''' calls that Windows Forms makes on a control.
''' </summary>
Module TestHelpers
    Public ReadOnly SettingsFolder As String = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData

    ''' <summary>
    ''' Calls a protected On... method of target with e, as Windows Forms does for input.
    ''' </summary>
    Public Sub Send(ByVal target As Object, ByVal method As String, ByVal e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, New Object() {e})
    End Sub

    Public Function Paint(ByVal c As Control) As Bitmap
        Dim bmp As New Bitmap(c.Width, c.Height)
        c.DrawToBitmap(bmp, New Rectangle(Point.Empty, c.Size))
        Return bmp
    End Function

    ''' <summary>
    ''' Paints only clip of c, as Windows Forms does when part of a control is uncovered, and
    ''' tells whether every pixel in clip matches a paint of the whole control.
    ''' </summary>
    Public Function RepaintsTheSame(ByVal c As Control, ByVal clip As Rectangle) As Boolean
        Using whole As Bitmap = Paint(c), part As New Bitmap(c.Width, c.Height)
            Using g As Graphics = Graphics.FromImage(part), e As New PaintEventArgs(g, clip)
                g.SetClip(clip)
                Send(c, "OnPaintBackground", e)
                Send(c, "OnPaint", e)
            End Using
            Return Enumerable.Range(clip.X, clip.Width).All(Function(x) Enumerable.Range(clip.Y, clip.Height).All( _
                Function(y) whole.GetPixel(x, y) = part.GetPixel(x, y)))
        End Using
    End Function

    Public Function MouseAt(ByVal x As Integer, ByVal y As Integer) As MouseEventArgs
        Return New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
    End Function
End Module
