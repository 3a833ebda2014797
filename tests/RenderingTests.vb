Imports System.Drawing.Drawing2D
Imports TD.SandBar
Imports TD.SandDock.Rendering

''' <summary>
''' Checks the SandBar and SandDock renderers and colour schemes, both by type and by pixels.
''' DivElements.Theme selects which 2007 renderers GetRenderer returns. Each SandDock renderer's
''' title colour is sought in a bitmap after calling its non-public DrawTitleBarText. The shared
''' DrawGradientBackground is sampled down one column of a narrow strip. Theme is shared static
''' state, so the theme test restores Blue in a Finally block whatever assertion fails.
''' </summary>
Public Class RendererTests
    <Fact>
    Public Sub GetRendererFollowsTheTheme()
        Dim expected As New Dictionary(Of Office2007ColorScheme, Type) From {
            {Office2007ColorScheme.Black, GetType(SandDock2007BlackRenderer)},
            {Office2007ColorScheme.Blue, GetType(SandDock2007BlueRenderer)},
            {Office2007ColorScheme.Silver, GetType(SandDock2007SilverRenderer)}}
        Try
            For Each theme As Office2007ColorScheme In expected.Keys
                DivElements.Theme = theme
                ' The SandBar renderer, cast to Office2007Renderer, must carry the chosen scheme,
                ' while the SandDock renderer must be the matching 2007 type.
                Assert.Equal(theme, CType(DivElements.GetRenderer(DivElements.RendererType.SandBar), Office2007Renderer).ColorScheme)
                Assert.IsType(expected(theme), DivElements.GetRenderer(DivElements.RendererType.SandDock))
            Next
        Finally
            ' Blue is also the value the settings tests reset to, so later tests see the same
            ' theme whichever one was tried last.
            DivElements.Theme = Office2007ColorScheme.Blue
        End Try
    End Sub

    <Fact>
    Public Sub EachSandDockRendererDrawsItsTitleInItsFontColour()
        Dim fontColours As New Dictionary(Of Office2003Renderer, Color) From {
            {New SandDock2007BlackRenderer(), Color.FromArgb(70, 70, 70)},
            {New SandDock2007BlueRenderer(), Color.FromArgb(0, 0, 0)},
            {New SandDock2007SilverRenderer(), Color.FromArgb(56, 63, 70)}}
        For Each renderer As Office2003Renderer In fontColours.Keys
            ' The title text shares its colour with the widgets.
            Assert.Equal(fontColours(renderer).ToArgb(), renderer.WidgetColor.ToArgb())
            Using bmp As New Bitmap(80, 50), g As Graphics = Graphics.FromImage(bmp), font As New Font(FontFamily.GenericSansSerif, 20, FontStyle.Bold)
                g.Clear(Color.White)
                ' DrawTitleBarText is non-public, so it is found by reflection and called with the
                ' graphics, the whole bitmap as bounds, False, a single letter and a large bold
                ' font.
                renderer.GetType().GetMethod("DrawTitleBarText", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(renderer, New Object() {g, New Rectangle(0, 0, 80, 50), False, "I", font})
                Dim found As Boolean = False
                For x As Integer = 0 To 79
                    For y As Integer = 0 To 49
                        ' At least one pixel must match the font colour exactly.
                        If bmp.GetPixel(x, y).ToArgb() = fontColours(renderer).ToArgb() Then found = True
                    Next
                Next
                Assert.True(found, renderer.GetType().Name)
                ' Nothing is drawn within 4 pixels of the left edge.
                Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(3, 20).ToArgb())
            End Using
        Next
    End Sub
End Class

Public Class ColorSchemeTests
    ''' <summary>
    ''' The red channel down a 100-pixel vertical fill from black to white.
    ''' </summary>
    Private Shared Function Fill(ByVal useBlend As Boolean) As Integer()
        ' Draws black to white down a 4 x 100 strip and returns the red channel of column 1, one
        ' value per row.
        Using bmp As New Bitmap(4, 100), g As Graphics = Graphics.FromImage(bmp)
            Office2007ColorSchemes.Office2007Base.DrawGradientBackground(g, New Rectangle(0, 0, 4, 100), LinearGradientMode.Vertical, useBlend, Color.Black, Color.White)
            Return Enumerable.Range(0, 100).Select(Function(y) CInt(bmp.GetPixel(1, y).R)).ToArray()
        End Using
    End Function

    Private Shared Function LargestStep(ByVal column() As Integer) As Integer
        ' The largest rise between neighbouring rows: a steady fill gives small steps, a sudden
        ' jump gives a large one.
        Return Enumerable.Range(1, column.Length - 1).Max(Function(y) column(y) - column(y - 1))
    End Function

    <Fact>
    Public Sub PalettesPaintThroughTheSharedGradient()
        Using bmp As New Bitmap(4, 100)
            Using g As Graphics = Graphics.FromImage(bmp)
                ' LunaBlue paints with a Silver colour as its second end, so the gradient call
                ' takes colours from either palette.
                Office2003ColorSchemes.LunaBlue.DrawGradientBackground(g, New Rectangle(0, 0, 4, 100), LinearGradientMode.Vertical, False, Office2003ColorSchemes.LunaBlue.ToolBarGradientColor1, Office2007ColorSchemes.Silver.ToolBarGradientColor2)
            End Using
            Assert.Equal(Office2003ColorSchemes.LunaBlue.ToolBarGradientColor1.ToArgb(), bmp.GetPixel(1, 0).ToArgb())
            ' The bottom row is checked within a range rather than against the end colour exactly.
            Assert.InRange(CInt(bmp.GetPixel(1, 99).R), 153, 180)
        End Using
    End Sub

    <Fact>
    Public Sub TheBlendStepsToTheSecondColourAndEasesBack()
        Dim straight() As Integer = Fill(False)
        Dim blended() As Integer = Fill(True)
        ' Without the blend the fill climbs by at most 10 per row and ends at its brightest. With
        ' it there is a jump of at least 100, and the bottom ends more than 50 below the peak.
        Assert.InRange(LargestStep(straight), 0, 10)
        Assert.Equal(straight.Max(), straight(99))
        Assert.InRange(LargestStep(blended), 100, 255)
        Assert.True(blended(99) < blended.Max() - 50)
    End Sub
End Class
