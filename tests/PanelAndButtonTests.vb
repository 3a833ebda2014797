Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

''' <summary>
''' Checks controls by painting them into bitmaps and reading pixels back. Each test builds a
''' control, drives it through the shared Send, MouseAt and Paint helpers, then compares colours or
''' whole pixel arrays. The display panel, chevron, Vista button, gradient panel, labels and header
''' line are tested on how their state changes what they draw. The About and shape editors are
''' driven through a recording editor service, and the breaker panel through a docking layout.
''' Several tests change one control step by step, so the order of steps within a test matters.
''' </summary>
Public Class DisplayPanelTests
    ''' <summary>
    ''' The colours across the left and right edges of a 40 x 30 panel's bevel.
    ''' </summary>
    Private Shared Function Edges(ByVal bevel As Bevel) As String
        ' Samples the three outermost columns on each side at mid-height (y = 15 of 30), so only
        ' the panel's left and right edges are compared, never its interior. The result is a
        ' comma-joined ARGB list, which makes it usable as a set or equality key.
        Using panel As New DisplayPanel() With {.Size = New Size(40, 30), .Bevel = bevel}, bmp As Bitmap = Paint(panel)
            Return String.Join(",", New Integer() {0, 1, 2, 37, 38, 39}.Select(Function(x) bmp.GetPixel(x, 15).ToArgb()))
        End Using
    End Function

    <Fact>
    Public Sub PaintsEachBevelStyleDifferently()
        ' HashSet.Add returns False on a repeat, so each style's edge string must differ from the
        ' strings of every style before it.
        Dim looks As New HashSet(Of String)
        For Each style As BevelStyle In [Enum].GetValues(GetType(BevelStyle))
            Assert.True(looks.Add(Edges(New Bevel(style, False, False))), style.ToString())
        Next
        ' With BevelStyle.None, all six samples must stay the background colour even when inverted
        ' and soft are both set, so those flags draw nothing without a style.
        Dim background As Integer = New DisplayPanel().BackColor.ToArgb()
        Assert.Equal(String.Join(",", Enumerable.Repeat(background, 6)), Edges(New Bevel(BevelStyle.None, True, True)))
    End Sub

    <Fact>
    Public Sub InvertedSwapsTheEdgesAndSoftChangesThem()
        ' Inverting a raised bevel must give exactly the lowered look at the sampled columns; the
        ' frame pair checks the same rule with soft set on both sides.
        Assert.Equal(Edges(New Bevel(BevelStyle.Lowered, False, False)), Edges(New Bevel(BevelStyle.Raised, True, False)))
        Assert.Equal(Edges(New Bevel(BevelStyle.FrameLowered, False, True)), Edges(New Bevel(BevelStyle.FrameRaised, True, True)))
        ' Soft must change at least one sampled colour of a plain raised bevel.
        Assert.NotEqual(Edges(New Bevel(BevelStyle.Raised, False, False)), Edges(New Bevel(BevelStyle.Raised, False, True)))
    End Sub
End Class

Public Class ChevronButtonTests
    <Fact>
    Public Sub EachClickTogglesExpandedAndItsText()
        Using chevron As New ChevronButton()
            Dim events As New List(Of String)
            ' Each handler records Expanded as it stands when the event fires; the expected
            ' sequence shows Click fires first and already sees the new value, then
            ' ExpandedChanged follows.
            AddHandler chevron.Click, Sub() events.Add("click " & chevron.Expanded)
            AddHandler chevron.ExpandedChanged, Sub() events.Add("changed " & chevron.Expanded)
            ' The & marks the following letter as the access key, so it is part of the expected
            ' text.
            Assert.Equal("Show &details", chevron.Text)
            Assert.NotNull(chevron.Image)
            ' OnClick is protected, so it is invoked by reflection to run the button's own click
            ' handling as a real click would.
            Send(chevron, "OnClick", EventArgs.Empty)
            Assert.True(chevron.Expanded)
            Assert.Equal("Hide &details", chevron.Text)
            Send(chevron, "OnClick", EventArgs.Empty)
            Assert.False(chevron.Expanded)
            Assert.Equal("Show &details", chevron.Text)
            Assert.Equal(New String() {"click True", "changed True", "click False", "changed False"}, events.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub SettingExpandedInCodeUpdatesTheTextWithoutTheEvent()
        Using chevron As New ChevronButton()
            Dim changes As Integer = 0
            ' Only clicks raise ExpandedChanged; assigning Expanded or the texts from code must
            ' update Text while the counter stays at zero.
            AddHandler chevron.ExpandedChanged, Sub() changes += 1
            ' Changing TextCollapsed while collapsed must show at once, not only on the next
            ' toggle.
            chevron.TextCollapsed = "More"
            Assert.Equal("More", chevron.Text)
            chevron.TextExpanded = "Less"
            chevron.Expanded = True
            Assert.Equal("Less", chevron.Text)
            Assert.Equal(0, changes)
        End Using
    End Sub
End Class

Public Class VistaButtonTests
    ''' <summary>
    ''' Flattens every pixel, column by column, into one array so two looks can be compared whole
    ''' with SequenceEqual.
    ''' </summary>
    Private Shared Function Look(ByVal button As VistaButton) As Integer()
        Using bmp As Bitmap = Paint(button)
            Dim pixels As New List(Of Integer)
            For x As Integer = 0 To bmp.Width - 1
                For y As Integer = 0 To bmp.Height - 1
                    pixels.Add(bmp.GetPixel(x, y).ToArgb())
                Next
            Next
            Return pixels.ToArray()
        End Using
    End Function

    <Fact>
    Public Sub DrawsItsNormalHotPressedFocusedAndDisabledLooks()
        Using button As New VistaButton() With {.Text = "OK"}
            Dim looks As New List(Of Integer())
            looks.Add(Look(button))
            ' Each state change is sent as the protected handler call Windows Forms would make;
            ' looks collects, in order, the normal, hot, pressed, focused and disabled drawings.
            Send(button, "OnMouseEnter", EventArgs.Empty)
            looks.Add(Look(button))
            Send(button, "OnMouseDown", MouseAt(5, 5))
            looks.Add(Look(button))
            ' Releasing over the button must restore exactly the hot look, and leaving must
            ' restore exactly the normal one.
            Send(button, "OnMouseUp", MouseAt(5, 5))
            Assert.Equal(looks(1), Look(button))
            Send(button, "OnMouseLeave", EventArgs.Empty)
            Assert.Equal(looks(0), Look(button))
            Send(button, "OnGotFocus", EventArgs.Empty)
            looks.Add(Look(button))
            ' Focus is dropped before disabling so the disabled look is taken without focus mixed
            ' in.
            Send(button, "OnLostFocus", EventArgs.Empty)
            button.Enabled = False
            looks.Add(Look(button))
            ' Every pair among the five looks must differ; the assertion message names the indices
            ' of a pair that matched.
            For i As Integer = 0 To looks.Count - 1
                For j As Integer = i + 1 To looks.Count - 1
                    Assert.False(looks(i).SequenceEqual(looks(j)), i & " and " & j)
                Next
            Next
            ' Repainting only the left 20 columns must match a full paint there, so the drawing
            ' must not change with the clip rectangle.
            Assert.True(RepaintsTheSame(button, New Rectangle(0, 0, 20, button.Height)))
        End Using
    End Sub
End Class

Public Class VistaGradientPanelTests
    ''' <summary>
    ''' Colours count as near when no channel differs by 40 or more, which allows for gradient
    ''' steps. Converting to Integer first lets the difference go negative before Abs is applied.
    ''' </summary>
    Private Shared Function Near(ByVal a As Color, ByVal b As Color) As Boolean
        Return Math.Max(Math.Abs(CInt(a.R) - b.R), Math.Max(Math.Abs(CInt(a.G) - b.G), Math.Abs(CInt(a.B) - b.B))) < 40
    End Function

    <Fact>
    Public Sub PaintsItsGradientsColourSetTextAndImage()
        Using panel As New VistaGradientPanel() With {.Size = New Size(200, 60), .GradientType = VistaGradientPanel.VistaPanelGradientType.Full}
            ' With the Custom set, BackColor1 and BackColor2 are the gradient's end colours; here
            ' they are black and white.
            panel.ColorSet = VistaGradientPanel.VistaPanelColorSet.Custom
            panel.BackColor1 = Color.Black
            panel.BackColor2 = Color.White
            Using bmp As Bitmap = Paint(panel)
                ' Sampled at mid-height, one pixel in from each side: Full must run from black at
                ' x=1 to clearly not black at x=198.
                Assert.True(Near(Color.Black, bmp.GetPixel(1, 30)) AndAlso Not Near(Color.Black, bmp.GetPixel(198, 30)))
            End Using
            ' Half runs out and back: white in the middle, black at both ends.
            panel.GradientType = VistaGradientPanel.VistaPanelGradientType.Half
            Using bmp As Bitmap = Paint(panel)
                Assert.True(Near(Color.Black, bmp.GetPixel(1, 30)) AndAlso Near(Color.White, bmp.GetPixel(100, 30)) AndAlso Near(Color.Black, bmp.GetPixel(198, 30)))
            End Using
            ' The button style steps to white early on and eases back.
            panel.GradientType = VistaGradientPanel.VistaPanelGradientType.VistaButtonStyle
            Using bmp As Bitmap = Paint(panel)
                ' At x=90 of 200 the button style is already near white, yet the right edge is
                ' not, so its white peak lies well before the end.
                Assert.True(Near(Color.White, bmp.GetPixel(90, 30)) AndAlso Not Near(Color.White, bmp.GetPixel(198, 30)))
            End Using

            ' WizardDialog must override the custom colours: the corner pixel is exactly white and
            ' ForeColor is black.
            panel.ColorSet = VistaGradientPanel.VistaPanelColorSet.WizardDialog
            panel.Text = "WWWW"
            ' A 16 x 16 red image at (150, 10) covers x 150–165 and y 10–25, so pixel (158, 18)
            ' lies inside it.
            panel.Image = New Bitmap(16, 16)
            Using g As Graphics = Graphics.FromImage(panel.Image)
                g.Clear(Color.Red)
            End Using
            panel.ImageLocation = New Point(150, 10)
            Assert.Equal(Color.Black, panel.ForeColor)
            Using bmp As Bitmap = Paint(panel)
                Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(1, 1).ToArgb())
                Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(158, 18).ToArgb())
                ' The text is transparent until TextColorAlpha is raised.
                Assert.DoesNotContain(Enumerable.Range(0, 100), Function(x) bmp.GetPixel(x, 30).R < 100)
            End Using
            ' At full alpha the text must show up as at least one dark pixel in the left 100
            ' columns at mid-height.
            panel.TextColorAlpha = 255
            Using bmp As Bitmap = Paint(panel)
                Assert.Contains(Enumerable.Range(0, 100), Function(x) bmp.GetPixel(x, 30).R < 100)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ImageClickedIsRaisedWithinTheImageBoundsOnly()
        ' ImageClicked and MouseClick are counted separately; with no Image set, a click at (10,
        ' 10) must raise no ImageClicked.
        Using panel As New VistaGradientPanel() With {.Size = New Size(200, 60), .ImageLocation = New Point(4, 4)}
            Dim imageClicks As Integer = 0
            Dim clicks As Integer = 0
            AddHandler panel.ImageClicked, Sub() imageClicks += 1
            AddHandler panel.MouseClick, Sub() clicks += 1
            Send(panel, "OnMouseClick", MouseAt(10, 10))
            Assert.Equal(0, imageClicks)
            panel.Image = New Bitmap(16, 16)
            ' With a 16 x 16 image at (4, 4) the hit area is x and y 4–19. The first two points
            ' are its opposite corners; each of the other three is one pixel outside, on a
            ' different side.
            For Each p As Point In New Point() {New Point(4, 4), New Point(19, 19), New Point(20, 10), New Point(10, 20), New Point(10, 3)}
                Send(panel, "OnMouseClick", MouseAt(p.X, p.Y))
            Next
            ' Only the two inside points raise ImageClicked, while MouseClick fires for all six
            ' sends, including the one made before the image was set.
            Assert.Equal(2, imageClicks)
            Assert.Equal(6, clicks)
        End Using
    End Sub
End Class

Public Class LabelTests
    <Fact>
    Public Sub HeadlineLabelIsLargerAndBlue()
        Using label As New VistaHeadlineLabel(), plain As New Label()
            ' The headline size must be the plain Label size divided by 0.75 (a 9 pt default would
            ' give 12 pt), to two decimal places.
            Assert.Equal(plain.Font.SizeInPoints / 0.75F, label.Font.SizeInPoints, 2)
            Assert.Equal(Color.FromArgb(0, 51, 153).ToArgb(), label.ForeColor.ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub HeaderLineDrawsALineAfterItsText()
        Using header As New HeaderLine() With {.Text = "Options"}
            Using bmp As Bitmap = Paint(header)
                ' Both checks use the row at half the control's height: x=190 must be exactly the
                ' line colour, and none of the first 20 columns, where the text begins, may be.
                Dim middle As Integer = CInt(header.Height / 2)
                Dim line As Integer = Color.FromArgb(182, 188, 204).ToArgb()
                Assert.Equal(line, bmp.GetPixel(190, middle).ToArgb())
                Assert.DoesNotContain(Enumerable.Range(0, 20), Function(x) bmp.GetPixel(x, middle).ToArgb() = line)
            End Using
            ' Only the right 50 columns are repainted, so the line must come out the same when
            ' drawn through a partial clip.
            Assert.True(RepaintsTheSame(header, New Rectangle(150, 0, 50, header.Height)))
        End Using
    End Sub
End Class

''' <summary>
''' The property grid's editor service: records the dialog it is asked to show.
''' </summary>
Friend Class RecordingEditorService
    Implements IServiceProvider, IWindowsFormsEditorService

    ''' <summary>
    ''' Set by ShowDialog to the dialog's title, a colon and a space, then each child control's Text
    ''' joined by spaces.
    ''' </summary>
    Public Shown As String

    Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
        ' Only the editor service is offered; a request for any other service type gets Nothing.
        Return If(serviceType Is GetType(IWindowsFormsEditorService), Me, Nothing)
    End Function

    Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
        ' Returns OK without displaying the form, so the test never waits on a modal window.
        Shown = dialog.Text & ": " & String.Join(" ", dialog.Controls.Cast(Of Control).Select(Function(c) c.Text))
        Return DialogResult.OK
    End Function

    ''' <summary>
    ''' The drop-down members do nothing; the editors tested here use modal dialogs.
    ''' </summary>
    Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
    End Sub

    Public Sub DropDownControl(ByVal control As Control) Implements IWindowsFormsEditorService.DropDownControl
    End Sub
End Class

Public Class EditorTests
    <Fact>
    Public Sub AboutOpensTheAboutDialogThroughItsEditor()
        ' Both control types must expose an About property handled the same way; each owner is
        ' disposed once checked.
        For Each owner As Control In New Control() {New VistaButton(), New VistaGradientPanel()}
            Dim about As PropertyDescriptor = TypeDescriptor.GetProperties(owner)("About")
            Dim editor As UITypeEditor = CType(about.GetEditor(GetType(UITypeEditor)), UITypeEditor)
            Assert.IsType(Of AboutBoxEditor)(editor)
            ' Modal style means EditValue edits through ShowDialog on the service, which the
            ' recorder captures.
            Assert.Equal(UITypeEditorEditStyle.Modal, editor.GetEditStyle(Nothing))
            Dim service As New RecordingEditorService()
            Dim text As String = CStr(about.GetValue(owner))
            Assert.StartsWith("Version ", text)
            ' EditValue must hand back the value unchanged. The recorded dialog must read "About",
            ' the version text and "OK", in that control order.
            Assert.Equal(text, editor.EditValue(Nothing, service, text))
            Assert.Equal("About: " & text & " OK", service.Shown)
            owner.Dispose()
        Next
    End Sub

    <Fact>
    Public Sub ShapeEditorPaintsAPreviewOfTheShape()
        ' The editor is looked up from the ShapeKinds type itself rather than from a property of a
        ' control.
        Dim editor As UITypeEditor = CType(TypeDescriptor.GetEditor(GetType(ShapeKinds), GetType(UITypeEditor)), UITypeEditor)
        Assert.IsType(Of ShapeEditor)(editor)
        Assert.True(editor.GetPaintValueSupported())
        Dim corners As New Dictionary(Of ShapeKinds, Color)
        For Each shape As ShapeKinds In New ShapeKinds() {ShapeKinds.Rectangle, ShapeKinds.Ellipse}
            Using bmp As New Bitmap(20, 20), g As Graphics = Graphics.FromImage(bmp)
                editor.PaintValue(New PaintValueEventArgs(Nothing, shape, g, New Rectangle(0, 0, 20, 20)))
                ' For both shapes, the left edge is black and the centre yellow. Only the corner
                ' pixel at (2, 2) tells them apart: yellow inside the rectangle, black outside the
                ' ellipse.
                Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(0, 10).ToArgb())
                Assert.Equal(Color.Yellow.ToArgb(), bmp.GetPixel(10, 10).ToArgb())
                corners(shape) = bmp.GetPixel(2, 2)
            End Using
        Next
        Assert.Equal(Color.Yellow.ToArgb(), corners(ShapeKinds.Rectangle).ToArgb())
        Assert.Equal(Color.Black.ToArgb(), corners(ShapeKinds.Ellipse).ToArgb())
    End Sub
End Class

Public Class BreakerPanelTests
    <Fact>
    Public Sub SpacesButtonsDockedRightAndStaysTransparent()
        ' Windows Forms docks the last-added control outermost, so second takes x 150–199, the
        ' breaker the next 15 pixels from 135, and first ends at 85.
        Using row As New Panel() With {.Size = New Size(200, 30)}
            Dim breaker As New BreakerPanel() With {.BackColor = Color.Red}
            Dim first As New Button() With {.Dock = DockStyle.Right, .Width = 50}
            Dim second As New Button() With {.Dock = DockStyle.Right, .Width = 50}
            row.Controls.AddRange(New Control() {first, breaker, second})
            row.PerformLayout()
            ' The Red set in the initializer must have been replaced by Transparent.
            Assert.Equal(Color.Transparent, breaker.BackColor)
            Assert.Equal(New Rectangle(135, 0, 15, 30), breaker.Bounds)
            Assert.Equal(85, first.Left)
        End Using
    End Sub
End Class
