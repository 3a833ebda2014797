''' <summary>
''' These tests cover the value-based instruments through their input handlers and through painted
''' bitmaps. ValuePresenterTests checks clamping, change events, arrow keys, scaled values, and how
''' a mouse press or drag becomes a value. InstrumentPaintTests reads single pixels of painted
''' controls to find the needle, the knob marker, the LEDs and the slider knob. LedSignTests samples
''' the sign's LED grid and steps its scroll one move at a time. Input goes in through the shared
''' Send helper, with mouse events from MouseAt, and each picture comes from Paint; positions are
''' worked out for the controls' default sizes or the sizes the tests set.
''' </summary>
Public Class ValuePresenterTests
    <Fact>
    Public Sub ValueStaysWithinTheRangeAndRaisesBothEventsOnAChange()
        Using dial As New Dial()
            Dim changes As Integer = 0
            Dim scaledChanges As Integer = 0
            ' Both events are counted so the test can show that a clamp raises them but setting a
            ' value the control already holds does not.
            AddHandler dial.ValueChanged, Sub() changes += 1
            AddHandler dial.ScaledValueChanged, Sub() scaledChanges += 1
            dial.Value = 150
            ' 150 is above Maximum, so it is clamped to 100.
            Assert.Equal(100, dial.Value)
            dial.Value = 100
            dial.Minimum = 20
            dial.Value = -5
            Assert.Equal(20, dial.Value)
            ' There are two changes: 150 clamped to 100, then -5 clamped to the new Minimum of 20.
            ' Setting 100 again and raising Minimum below the value raise nothing.
            Assert.Equal(2, changes)
            Assert.Equal(2, scaledChanges)
        End Using
    End Sub

    <Fact>
    Public Sub ArrowKeysMoveByIncrementOnlyOnEnabledEditableControls()
        Using dial As New Dial() With {.Increment = 7, .Value = 50}, meter As New Meter() With {.Value = 50}
            For Each key As Keys In New Keys() {Keys.Up, Keys.Right, Keys.Down, Keys.Down, Keys.Left}
                Send(dial, "OnKeyDown", New KeyEventArgs(key))
                Send(meter, "OnKeyDown", New KeyEventArgs(key))
            Next
            ' Up and Right add 7 and Down and Left take 7 away, so the value goes 50, 57, 64, 57,
            ' 50, 43. The meter ignores the same keys and stays at 50.
            Assert.Equal(43, dial.Value)
            Assert.Equal(50, meter.Value)
            dial.Enabled = False
            Send(dial, "OnKeyDown", New KeyEventArgs(Keys.Up))
            ' A disabled dial ignores keys.
            Assert.Equal(43, dial.Value)
        End Using
    End Sub

    <Fact>
    Public Sub ScaledValueDividesByNumberScaleAndRoundsHalfToEven()
        Using dial As New Dial() With {.NumberScale = 10, .Value = 25}
            ' 25 divided by a NumberScale of 10 is 2.5.
            Assert.Equal(2.5, dial.ScaledValue)
            dial.ScaledValue = 0.25
            ' 0.25 times 10 is 2.5, which rounds to the even 2, and 0.75 gives 7.5, which rounds
            ' to 8.
            Assert.Equal(2, dial.Value)
            dial.ScaledValue = 0.75
            Assert.Equal(8, dial.Value)
            dial.ScaledValue = 50
            ' 50 scales to 500, which is clamped to Maximum, 100.
            Assert.Equal(100, dial.Value)
        End Using
    End Sub

    ''' <summary>
    ''' Presses the left button at (x, y) and returns the value it gives.
    ''' </summary>
    Private Shared Function PressAt(ByVal c As ValuePresenter, ByVal x As Integer, ByVal y As Integer) As Integer
        ' A press and a release at the same point set the value once.
        Send(c, "OnMouseDown", MouseAt(x, y))
        Send(c, "OnMouseUp", MouseAt(x, y))
        Return c.Value
    End Function

    <Fact>
    Public Sub DialAndKnobTakeTheValueFromTheAngleOfThePress()
        For Each c As ValuePresenter In New ValuePresenter() {New Dial(), New Knob()}
            ' 128 x 128, centred on (64, 64): the ends are at the lower left and lower right.
            Assert.Equal(50, PressAt(c, 64, 10))
            Assert.Equal(0, PressAt(c, 10, 118))
            Assert.Equal(100, PressAt(c, 118, 118))
            ' Straight left is 45 degrees past the start: 45 / 270 of 100 is 16.7, which rounds to
            ' 17.
            Assert.Equal(17, PressAt(c, 10, 64))
            ' Straight down lies in the gap between the two ends and gives 100.
            Assert.Equal(100, PressAt(c, 64, 120))
            ' The centre counts as 90 degrees right of straight up.
            Assert.Equal(83, PressAt(c, 64, 64))
            ' Each control is disposed inside the loop, since For Each gives no Using.
            c.Dispose()
        Next
    End Sub

    <Fact>
    Public Sub LevelSliderTakesTheValueAlongItsTrackAndFollowsADrag()
        Using slider As New LevelSlider()
            ' Vertical 24 x 128: the track runs from 5 to 123, Minimum at the bottom.
            Assert.Equal(0, PressAt(slider, 12, 123))
            Assert.Equal(100, PressAt(slider, 12, 5))
            ' (123 - 64) / 118 is 0.5, so the middle of the track gives 50.
            Assert.Equal(50, PressAt(slider, 12, 64))
            Send(slider, "OnMouseDown", MouseAt(12, 93))
            ' (123 - 93) / 118 of 100 is 25.4, which gives 25.
            Assert.Equal(25, slider.Value)
            Send(slider, "OnMouseMove", MouseAt(12, 200))
            ' While the button is down, dragging past the bottom of the track clamps the value to
            ' 0.
            Assert.Equal(0, slider.Value)
            Send(slider, "OnMouseUp", MouseAt(12, 200))
            Send(slider, "OnMouseMove", MouseAt(12, 5))
            ' After the release, moving the mouse no longer changes the value.
            Assert.Equal(0, slider.Value)

            slider.Orientation = Orientation.Horizontal
            slider.Size = New Size(128, 24)
            ' A horizontal slider puts Minimum at the left. Its track runs from 4 to 124, so x =
            ' 64 is half way.
            Assert.Equal(0, PressAt(slider, 4, 12))
            Assert.Equal(100, PressAt(slider, 124, 12))
            Assert.Equal(50, PressAt(slider, 64, 12))
        End Using
    End Sub
End Class

Public Class InstrumentPaintTests
    Private Shared Function IsRed(ByVal c As Color) As Boolean
        ' The bounds are loose so that a needle pixel counts as red even if its exact shade
        ' varies.
        Return c.R > 150 AndAlso c.G < 100 AndAlso c.B < 100
    End Function

    ''' <summary>
    ''' Paints c at two values and returns the pixel at (x, y) for each.
    ''' </summary>
    Private Shared Function PixelAt(ByVal c As ValuePresenter, ByVal value As Integer, ByVal x As Integer, ByVal y As Integer) As Color
        c.Value = value
        Using bmp As Bitmap = Paint(c)
            Return bmp.GetPixel(x, y)
        End Using
    End Function

    <Fact>
    Public Sub DialKnobAndMeterPointAtTheirValue()
        Using dial As New Dial(), knob As New Knob(), meter As New Meter()
            ' Half way points straight up from the centre, or from the middle of the meter's bottom edge.
            Assert.True(IsRed(PixelAt(dial, 50, 64, 50)))
            Assert.False(IsRed(PixelAt(dial, 0, 64, 50)))
            ' At 50 the knob's marker is exact green at (64, 40).
            Assert.Equal(Color.Green.ToArgb(), PixelAt(knob, 50, 64, 40).ToArgb())
            Assert.NotEqual(Color.Green.ToArgb(), PixelAt(knob, 0, 64, 40).ToArgb())
            Assert.True(IsRed(PixelAt(meter, 50, 84, 60)))
            Assert.False(IsRed(PixelAt(meter, 0, 84, 60)))
            ' Zero tick and number frequencies draw no ticks or numbers instead of hanging or throwing.
            meter.NumberFrequency = 0
            ' c is typed Object, so each control's frequencies are set by late binding.
            For Each c As Object In New Object() {dial, knob, meter}
                c.SmallTickFrequency = 0
                ' Painting runs on a task whose Wait returns False after 5 seconds, so a paint
                ' that never ends fails the test, with the type's name, instead of hanging it.
                Assert.True(Threading.Tasks.Task.Run(Sub() Paint(c).Dispose()).Wait(5000), c.GetType().Name)
                c.SmallTickFrequency = 1
                c.LargeTickFrequency = 0
                ' With LargeTickFrequency at 0, the paint only has to finish without throwing.
                Paint(c).Dispose()
            Next
        End Using
    End Sub

    <Fact>
    Public Sub LevelBarLightsFromTheStartInLedsOrSmoothly()
        Using bar As New LevelBar() With {.Value = 50}
            For Each smooth As Boolean In New Boolean() {False, True}
                bar.Smooth = smooth
                bar.Orientation = Orientation.Vertical
                bar.Size = New Size(24, 128)
                Using bmp As Bitmap = Paint(bar)
                    ' At Value 50 on a 128-pixel bar, rows 126 and 70 lie in the lit lower half
                    ' and row 2 lies in the dark upper half.
                    Assert.True(bmp.GetPixel(12, 126).G > 200, "lit bottom")
                    Assert.True(bmp.GetPixel(12, 70).G > 200, "lit below half")
                    Assert.True(bmp.GetPixel(12, 2).R < 140, "dark top")
                    ' In LED mode, row 124 falls in the black gap between LEDs, and the smooth bar
                    ' has no gap there.
                    Assert.Equal(Not smooth, bmp.GetPixel(12, 124).ToArgb() = Color.Black.ToArgb())
                End Using
                bar.Orientation = Orientation.Horizontal
                bar.Size = New Size(128, 24)
                Using bmp As Bitmap = Paint(bar)
                    Assert.True(bmp.GetPixel(2, 12).G > 200, "lit left")
                    Assert.True(bmp.GetPixel(126, 12).R < 140, "dark right")
                    ' Horizontal bars light from the left, with the same gap at x = 124 in LED
                    ' mode.
                    Assert.Equal(Not smooth, bmp.GetPixel(124, 12).ToArgb() = Color.Black.ToArgb())
                End Using
            Next
        End Using
    End Sub

    <Fact>
    Public Sub LevelSliderDrawsItsKnobAtTheValue()
        Using slider As New LevelSlider()
            ' At 25 the knob's centre is 30 pixels above the bottom of the 118-pixel track.
            Assert.Equal(Color.Green.ToArgb(), PixelAt(slider, 25, 12, 93).ToArgb())
            Assert.NotEqual(Color.Green.ToArgb(), PixelAt(slider, 75, 12, 93).ToArgb())
        End Using
    End Sub
End Class

Public Class LedSignTests
    ''' <summary>
    ''' Reading the private scroll offset lets the tests measure each scroll step.
    ''' </summary>
    Private Shared ReadOnly Offset As FieldInfo = GetType(LedSign).GetField("_TextOffset", BindingFlags.Instance Or BindingFlags.NonPublic)

    Private Shared Function LitLeds(ByVal sign As LedSign) As String
        Dim lit As New Text.StringBuilder()
        Using bmp As Bitmap = Paint(sign)
            ' One pixel is sampled every 3 pixels across and down, column by column, and a 1 is
            ' written where it exactly equals ForeColor.
            For x As Integer = 1 To sign.Width - 2 Step 3
                For y As Integer = 1 To sign.Height - 2 Step 3
                    lit.Append(If(bmp.GetPixel(x, y).ToArgb() = sign.ForeColor.ToArgb(), "1", "0"))
                Next
            Next
        End Using
        Return lit.ToString()
    End Function

    <Fact>
    Public Sub ShowsTextInLedsAndScrollsItOnItsTimer()
        Using sign As New LedSign() With {.Text = "Hi", .Size = New Size(90, 30)}
            Dim still As String = LitLeds(sign)
            Assert.Contains("1", still)
            Assert.Contains("0", still)
            ' Without scrolling, a second paint gives the same pattern.
            Assert.Equal(still, LitLeds(sign))

            sign.ScrollInterval = 10
            sign.ScrollText = True
            Dim frames As New HashSet(Of String)
            Dim clock As Stopwatch = Stopwatch.StartNew()
            ' DoEvents lets the 10 ms scroll timer tick, and the loop stops after one second or
            ' once it has three different frames.
            While clock.ElapsedMilliseconds < 1000 AndAlso frames.Count < 3
                Application.DoEvents()
                frames.Add(LitLeds(sign))
                Threading.Thread.Sleep(15)
            End While
            ' Three distinct frames show the text moved at least twice.
            Assert.Equal(3, frames.Count)
            sign.ScrollText = False
        End Using
    End Sub

    <Fact>
    Public Sub EachScrollStyleTurnsAtTheEndOfTheGrid()
        For Each style As TextScrollStyle In New TextScrollStyle() {TextScrollStyle.RightToLeft, TextScrollStyle.LeftToRight, TextScrollStyle.Reverse}
            Using sign As New LedSign() With {.Text = "I", .Size = New Size(60, 30), .ScrollStyle = style, .ScrollText = True}
                Paint(sign).Dispose()
                Dim steps As New List(Of Integer)
                Dim previous As Integer = CInt(Offset.GetValue(sign))
                For i As Integer = 1 To 100
                    ' DoScroll is called directly, one scroll step per call, instead of waiting
                    ' for the timer.
                    GetType(LedSign).GetMethod("DoScroll", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(sign, Nothing)
                    steps.Add(CInt(Offset.GetValue(sign)) - previous)
                    previous = CInt(Offset.GetValue(sign))
                Next
                Select Case style
                    Case TextScrollStyle.RightToLeft
                        ' Leftwards, and back to the right edge (column 20) once the text has left.
                        Assert.True(steps.All(Function(s) s = -1 OrElse s > 20), style.ToString())
                        Assert.Contains(steps, Function(s) s > 20)
                    Case TextScrollStyle.LeftToRight
                        ' LeftToRight mirrors it, with steps of +1 and jumps back of more than 20
                        ' columns.
                        Assert.True(steps.All(Function(s) s = 1 OrElse s < -20), style.ToString())
                        Assert.Contains(steps, Function(s) s < -20)
                    Case TextScrollStyle.Reverse
                        Assert.True(steps.All(Function(s) s = 1 OrElse s = -1), style.ToString())
                        ' Reverse only ever moves one column and starts leftwards, and its +1
                        ' steps show it turns at the end.
                        Assert.Equal(-1, steps(0))
                        Assert.Contains(1, steps)
                End Select
            End Using
        Next
    End Sub
End Class
