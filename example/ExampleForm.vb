''' <summary>
''' The example program: one of each control of the Controls part, and the Framework part's
''' settings, sorting and logging as a program uses them.
''' </summary>
Public Class ExampleForm
    Inherits Form

    Private WithEvents songs As New ListView() With {.Name = "ExampleSongs", .Dock = DockStyle.Fill}
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to songs and slider. The slider, bar and
    ''' meter all start at 40, so they agree before the slider is first moved.
    ''' </summary>
    Private WithEvents slider As New LevelSlider() With {.Value = 40}
    Private ReadOnly bar As New LevelBar() With {.Value = 40}
    Private ReadOnly meter As New Meter() With {.Value = 40, .Text = "Level"}
    ''' <summary>
    ''' It starts at Descending so the first header click switches it to Ascending.
    ''' </summary>
    Private sortOrder As SortOrder = SortOrder.Descending

    Public Shared Sub Main()
        ' Visual styles are turned on before any form or control is created.
        Application.EnableVisualStyles()
        Application.Run(New ExampleForm())
    End Sub

    Public Sub New()
        Name = "ExampleForm"
        Text = "ZenviMex example"
        ClientSize = New Size(900, 600)

        Dim gauges As New FlowLayoutPanel() With {.Dock = DockStyle.Fill}
        gauges.Controls.AddRange(New Control() {
            New VistaHeadlineLabel() With {.Text = "Instruments", .AutoSize = True},
            New HeaderLine() With {.Text = "Gauges and signs", .Width = 860},
            New Dial() With {.Value = 30, .Text = "Dial"},
            New Knob() With {.Value = 70, .ShowValue = True, .Text = "Knob"},
            meter, bar, slider,
            New LedSign() With {.Text = "Hello from the LED sign", .Size = New Size(300, 40), .ScrollText = True},
            New VistaGradientPanel() With {.Text = "Vista gradient panel", .TextColorAlpha = 255, .TextLeftOffset = 8, .Size = New Size(260, 60)}})

        Dim wizard As New WizardBase.WizardControl() With {.Dock = DockStyle.Right, .Width = 460}
        ' Each step added fills the wizard's step area. With two steps, step 1 shows with Back off
        ' and Next on. Next then leads to step 2, where Next turns off.
        wizard.Steps.Add(New Label() With {.Text = "Step 1: press Next.", .TextAlign = ContentAlignment.MiddleCenter})
        wizard.Steps.Add(New Label() With {.Text = "Step 2: press Back or Finish.", .TextAlign = ContentAlignment.MiddleCenter})
        ' Finish only writes a log line; the form does nothing else when the wizard finishes.
        AddHandler wizard.FinishButtonClick, Sub(sender, args) Framework.Logging.WriteLine("Wizard finished")

        Dim list As New DisplayPanel() With {.Dock = DockStyle.Fill, .Padding = New Padding(3)}
        list.Bevel.Style = BevelStyle.Lowered
        list.Controls.Add(songs)
        Dim lower As New Panel() With {.Dock = DockStyle.Bottom, .Height = 200}
        ' Docking runs from the last control added, so the wizard takes the right 460 pixels of
        ' lower and the list fills the rest.
        lower.Controls.AddRange(New Control() {list, wizard})

        Dim closeButton As New VistaButton() With {.Text = "Close", .Dock = DockStyle.Right}
        AddHandler closeButton.Click, Sub() Close()
        Dim buttons As New Panel() With {.Dock = DockStyle.Bottom, .Height = 40}
        ' closeButton is added last, so it docks at the far right.
        buttons.Controls.AddRange(New Control() {New ChevronButton() With {.Dock = DockStyle.Right, .Width = 120}, New BreakerPanel(), closeButton})

        ' buttons, added last, docks first at the very bottom, lower stacks above it and gauges
        ' fills what remains.
        Controls.AddRange(New Control() {gauges, lower, buttons})
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Settings load in this order and are saved in the reverse order when the form closes.
        Framework.DivElements.Load()
        Framework.Forms.Load(Me)
        Framework.ListView.Setup(songs)
        songs.Columns.Add("Title", 200)
        songs.Columns.Add("Length", 80, HorizontalAlignment.Right)
        songs.Columns.Add("Added", 120)
        Framework.ListView.Load(songs)
        ' The Length and Added cells hold plain number and date text, which the comparer sorts by
        ' value: ascending by Length gives 98, 215, 1004.
        songs.Items.Add(New ListViewItem(New String() {"A Song", "215", "2024-03-01"}))
        songs.Items.Add(New ListViewItem(New String() {"Old McDonald", "98", "2023-12-24"}))
        songs.Items.Add(New ListViewItem(New String() {"The Band", "1004", "2025-06-30"}))
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        ' Saving happens before MyBase.OnFormClosing raises FormClosing, so it runs even if a
        ' handler then cancels the close.
        Framework.Forms.Save(Me)
        Framework.ListView.Save(songs)
        Framework.DivElements.Save()
        Framework.Logging.WriteLine("Example closed at " & DateTime.Now.ToString())
        MyBase.OnFormClosing(e)
    End Sub

    ''' <summary>
    ''' Each click on a column header sorts by it, turning the order round.
    ''' </summary>
    Private Sub songs_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles songs.ColumnClick
        ' Every click flips the one shared order, whichever column is clicked.
        sortOrder = If(sortOrder = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending)
        ' A new comparer is set on each click, and setting ListViewItemSorter makes the list sort
        ' again.
        songs.ListViewItemSorter = New Framework.ListViewComparer(e.Column, sortOrder)
    End Sub

    Private Sub slider_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles slider.ValueChanged
        ' The bar and meter follow the slider, so all three show the same level.
        bar.Value = slider.Value
        meter.Value = slider.Value
    End Sub
End Class
