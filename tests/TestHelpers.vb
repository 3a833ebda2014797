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

    Public Function MouseAt(ByVal x As Integer, ByVal y As Integer) As MouseEventArgs
        Return New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
    End Function
End Module
