' Renders Text as a dot-matrix sign. Each Draw rasterises the text into a small bitmap with one
' pixel per LED, then paints every pixel as a 2x2 square on a 3-pixel grid, lit in ForeColor or
' dimmed to a third of it. Scrolling runs off a Windows Forms timer created the first time
' ScrollText is turned on; each tick shifts _TextOffset by _TextMove and invalidates. _TextLength
' doubles as a setup flag: ResetScroll zeroes it whenever text, size or style change, and the next
' Draw then calls InitScroll to measure the text and choose the start offset and direction.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Represents a led-sign instrument.
''' </summary>
<ToolboxBitmap(GetType(LedSign))>
<ToolboxItemFilter("System.Windows.Forms")>
<ToolboxItem(True)>
Public Class LedSign
    Inherits InstrumentationControl

#Region "Fields"
    Private WithEvents timer As System.Windows.Forms.Timer
    Private _TextLength As Integer = 0
    ''' <summary>
    ''' Horizontal position, in LED columns, at which the text is drawn into the LED bitmap; it
    ''' stays 0 when not scrolling, so static text sits at the left edge.
    ''' </summary>
    Private _TextOffset As Integer = 0
    ''' <summary>
    ''' Columns added per tick: -1 moves the text left and 1 moves it right; Reverse flips the sign
    ''' at each end.
    ''' </summary>
    Private _TextMove As Integer = 0
    Private _ScrollInterval As Integer = 100
    Private _ScrollStyle As TextScrollStyle = TextScrollStyle.RightToLeft
    Private _ScrollText As Boolean = False
#End Region

#Region "Constructor(s)"
    ''' <summary>
    ''' Initialize the control.
    ''' </summary>
    Public Sub New()
        ' This equals the field initialiser, so the setter returns at once and no timer is
        ' touched.
        ScrollInterval = 100

        ' Black and Lime match the DefaultValue attributes on the overridden color properties, so
        ' the designer only serialises them once they are changed.
        BackColor = Color.Black
        ForeColor = Color.Lime
    End Sub
#End Region

#Region "Methods"
    Private Sub CreateTimer()
        ' The timer is created lazily and reused; turning ScrollText off later disables it rather
        ' than disposing it.
        If timer Is Nothing Then
            timer = New System.Windows.Forms.Timer()
        End If
    End Sub

    Private Sub DisposeTimer()
        If timer IsNot Nothing Then
            timer.Dispose()
            timer = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Advances one step and wraps once the text is wholly outside the LED columns. With a
    ''' 200-pixel work width (right bound 1 + 66.67) and 50-pixel text, RightToLeft starts at 67 and
    ''' moves left until the offset reaches -52, then jumps back to 67. LeftToRight runs from -50
    ''' until 68 and restarts at -50. Reverse only flips the direction, so the next tick moves the
    ''' text back in.
    ''' </summary>
    Private Sub DoScroll()
        _TextOffset = _TextOffset + _TextMove
        Invalidate()

        If (_TextOffset < -_TextLength - 1) OrElse (_TextOffset > 1 + WorkRectangle.Width / 3) Then
            Select Case ScrollStyle
                Case TextScrollStyle.RightToLeft
                    _TextOffset = CInt(WorkRectangle.Width / 3)
                Case TextScrollStyle.LeftToRight
                    _TextOffset = -_TextLength
                Case TextScrollStyle.Reverse
                    _TextMove = _TextMove * -1
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Measures the text with the control's Graphics and places it just past the right edge (the
    ''' column count) for the leftward styles, or just past the left edge (minus its width) for
    ''' LeftToRight.
    ''' </summary>
    Private Sub InitScroll(g As Graphics)
        _TextLength = CInt(g.MeasureString(Text, Font).Width)
        Select Case ScrollStyle
            Case TextScrollStyle.RightToLeft
                _TextOffset = CInt(WorkRectangle.Width / 3)
                _TextMove = -1
            Case TextScrollStyle.LeftToRight
                _TextOffset = -_TextLength
                _TextMove = 1
            Case TextScrollStyle.Reverse
                _TextOffset = CInt(WorkRectangle.Width / 3)
                _TextMove = -1
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Zeroing _TextLength makes the next Draw rerun InitScroll while ScrollText is on; the zero
    ''' offset is where a non-scrolling sign draws its text.
    ''' </summary>
    Private Sub ResetScroll()
        _TextLength = 0
        _TextOffset = 0
    End Sub

    Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
        DoScroll()
    End Sub

    ''' <summary>
    ''' Does nothing until CreateTimer has run; after that the interval follows ScrollInterval and
    ''' ticking follows ScrollText.
    ''' </summary>
    Private Sub UpdateTimerSettings()
        If timer IsNot Nothing Then
            timer.Interval = ScrollInterval
            timer.Enabled = ScrollText
        End If
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets or sets the background color of control.
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.Color), "Black")>
    Public Overrides Property BackColor As System.Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(value As System.Drawing.Color)
            MyBase.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the default size of control.
    ''' </summary>
    Protected Overrides ReadOnly Property DefaultSize As Size
        Get
            Return New Size(200, 100)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the foreground color of control.
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.Color), "Lime")>
    Public Overrides Property ForeColor As System.Drawing.Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(value As System.Drawing.Color)
            MyBase.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the time interval (in milliseconds) 
    ''' between ticks when scrolling text.
    ''' </summary>
    <Category("Appearance")>
    <Description("Scrolling ticks interval")>
    <DefaultValue(100)>
    Public Property ScrollInterval As Integer
        Get
            Return _ScrollInterval
        End Get
        Set(value As Integer)
            ' A change made before the timer exists is applied later, when ScrollText creates the
            ' timer and calls UpdateTimerSettings.
            If value <> _ScrollInterval Then
                _ScrollInterval = value
                UpdateTimerSettings()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the scroll style of controls text.
    ''' </summary>
    <Category("Appearance")>
    <Description("Text scrolling direction")>
    <DefaultValue(0)>
    Public Property ScrollStyle As TextScrollStyle
        Get
            Return _ScrollStyle
        End Get
        Set(value As TextScrollStyle)
            If value <> _ScrollStyle Then
                _ScrollStyle = value
                ' Starting offset and direction depend on the style, so InitScroll is forced to
                ' run again.
                ResetScroll()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the value indicating whether to scroll text.
    ''' </summary>
    <Category("Appearance")>
    <Description("Indicate whether text should be scrolled")>
    <DefaultValue(False)>
    Public Property ScrollText As Boolean
        Get
            Return _ScrollText
        End Get
        Set(value As Boolean)
            If value <> _ScrollText Then

                ' Turning scrolling on starts from a fresh InitScroll; turning it off leaves the
                ' text unshifted at offset 0, with the timer kept but disabled.
                ResetScroll()
                _ScrollText = value
                If _ScrollText Then
                    CreateTimer()
                End If
                If timer IsNot Nothing Then
                    UpdateTimerSettings()
                End If
                Invalidate()
            End If
        End Set
    End Property
#End Region

#Region "Overrides"
    ''' <summary>
    ''' Release all resources used by control.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)

        If disposing Then

            ' The timer is released only on explicit disposal, not from a finaliser.
            If timer IsNot Nothing Then
                timer.Dispose()
                timer = Nothing
            End If

        End If
        MyBase.Dispose(disposing)

    End Sub

    ''' <summary>
    ''' Draw the control.
    ''' </summary>
    Protected Overrides Sub Draw(g As Graphics, r As Rectangle)
        MyBase.Draw(g, r)


        Dim workRect As Rectangle = Me.WorkRectangle

        ' There is one LED per 3 pixels in each direction, so a 200x100 work area gives
        ' CInt(66.67) = 67 columns by CInt(33.33) = 33 rows.
        Dim columns As Integer = CInt(workRect.Width / 3)

        Dim rows As Integer = CInt(workRect.Height / 3)

        Dim textImage As New Bitmap(columns, rows)

        Dim textG As Graphics = Graphics.FromImage(textImage)

        ' Scroll setup needs a Graphics to measure the text, so it happens here, on the first draw
        ' after a reset.
        If _TextLength = 0 AndAlso ScrollText Then
            InitScroll(g)
        End If

        ' Text is drawn white on black, so below a nonzero red channel marks a lit pixel whatever
        ' ForeColor is.
        textG.FillRectangle(Brushes.Black, 0, 0, columns, rows)

        ' The 1-pixel margin and _TextOffset are in bitmap pixels, which map one-to-one to LED
        ' columns.
        textG.DrawString(Me.Text, Me.Font, Brushes.White, 1 + _TextOffset, 1)

        Dim lightBrush, darkBrush As Brush

        lightBrush = New SolidBrush(Me.ForeColor)

        ' Unlit LEDs use a third of each ForeColor channel; Lime (0,255,0) gives (0,85,0).
        darkBrush = New SolidBrush(
            Color.FromArgb(
                CInt(Me.ForeColor.R / 3),
                CInt(Me.ForeColor.G / 3),
                CInt(Me.ForeColor.B / 3)
            )
        )

        Dim ledBrush As Brush

        For i As Integer = 0 To columns - 1
            For j As Integer = 0 To rows - 1

                If textImage.GetPixel(i, j).R <> 0 Then

                    ledBrush = lightBrush

                Else

                    ledBrush = darkBrush

                End If

                ' Each LED is 2x2 pixels with a 1-pixel gap, starting 1 pixel inside the work
                ' rectangle.
                g.FillRectangle(ledBrush, workRect.X + 1 + i * 3, workRect.Y + 1 + j * 3, 2, 2)
            Next
        Next

        textG.Dispose()

        textImage.Dispose()
        lightBrush.Dispose()
        darkBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Handle the resizing event.
    ''' </summary>
    Protected Overrides Sub OnResize(e As EventArgs)
        ' The wrap bounds depend on the work width, so the scroll state is rebuilt at the new
        ' size.
        ResetScroll()
        MyBase.OnResize(e)
    End Sub

    ''' <summary>
    ''' Handle the TextChanged event.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(e As EventArgs)
        ' Scroll length is measured from Text, so the text must be remeasured and repainted.
        ResetScroll()
        Invalidate()
        MyBase.OnTextChanged(e)
    End Sub
#End Region
End Class
