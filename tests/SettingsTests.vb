Imports TD.SandBar

''' <summary>
''' Checks that settings survive a round trip through XML files in the shared settings folder.
''' DivElements keeps a theme and two layout strings, saved either unnamed to one file or under a
''' name to a prefixed file. Forms keeps a form's bounds and state by form name, and the ListView
''' helper keeps columns and view flags by list name. DivElements values are static and outlive a
''' test, so Dispose, which xUnit runs after each test, deletes both files and restores Blue with
''' empty layouts.
''' </summary>
Public Class DivElementsTests
    Implements IDisposable

    Private Shared Function SettingsFile(ByVal name As String) As String
        ' The name is prefixed directly, so "" gives the shared file and "Orders_" the file that
        ' Save("Orders") is expected to write.
        Return Path.Combine(SettingsFolder, name & "DivElementsSettings.xml")
    End Function

    Private Shared Sub SetValues(ByVal theme As Office2007ColorScheme, ByVal layout As String)
        DivElements.Theme = theme
        ' The Bar and Dock suffixes make the two layouts differ, so a load that swapped them would
        ' fail.
        DivElements.SandBarLayout = layout & "Bar"
        DivElements.SandDockLayout = layout & "Dock"
    End Sub

    Private Shared Sub AssertValues(ByVal theme As Office2007ColorScheme, ByVal layout As String)
        Assert.Equal(theme, DivElements.Theme)
        Assert.Equal(layout & "Bar", DivElements.SandBarLayout)
        Assert.Equal(layout & "Dock", DivElements.SandDockLayout)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(SettingsFile(""))
        File.Delete(SettingsFile("Orders_"))
        SetValues(Office2007ColorScheme.Blue, "")
        ' SetValues with "" still leaves "Bar" and "Dock", so both layouts are cleared again
        ' afterward.
        DivElements.SandBarLayout = ""
        DivElements.SandDockLayout = ""
    End Sub

    <Fact>
    Public Sub SaveAndLoadKeepTheSharedFileApartFromTheNamedOne()
        SetValues(Office2007ColorScheme.Black, "shared")
        DivElements.Save()
        SetValues(Office2007ColorScheme.Silver, "orders")
        DivElements.Save("Orders")
        Assert.True(File.Exists(SettingsFile("")))
        Assert.True(File.Exists(SettingsFile("Orders_")))

        ' The values are changed before loading, so each Load must really restore them; each file
        ' must bring back only its own values.
        SetValues(Office2007ColorScheme.Blue, "changed")
        DivElements.Load()
        AssertValues(Office2007ColorScheme.Black, "shared")
        DivElements.Load("Orders")
        AssertValues(Office2007ColorScheme.Silver, "orders")
    End Sub

    <Fact>
    Public Sub LoadWithoutAFileLeavesTheValues()
        SetValues(Office2007ColorScheme.Silver, "kept")
        DivElements.Load()
        ' Neither file exists here, so both loads must leave the current values untouched rather
        ' than reset them.
        DivElements.Load("Missing")
        AssertValues(Office2007ColorScheme.Silver, "kept")
    End Sub
End Class

Public Class FormsTests
    <Fact>
    Public Sub SaveAndLoadRestoreSizePositionAndState()
        ' This is the file the test expects Forms.Save to write for this form Name; it is deleted
        ' whatever happens.
        Dim fileName As String = Path.Combine(SettingsFolder, "SettingsTestForm_FormSettings.xml")
        Try
            Using saved As New Form() With {.Name = "SettingsTestForm", .StartPosition = FormStartPosition.Manual}
                saved.Location = New Point(40, 30)
                saved.Size = New Size(420, 310)
                ' The minimized state is saved along with the bounds, and the loaded form must
                ' come back minimized at the same location and size.
                saved.WindowState = FormWindowState.Minimized
                Forms.Save(saved)
            End Using
            Using loaded As New Form() With {.Name = "SettingsTestForm", .StartPosition = FormStartPosition.Manual}
                Forms.Load(loaded)
                Assert.Equal(New Point(40, 30), loaded.Location)
                Assert.Equal(New Size(420, 310), loaded.Size)
                Assert.Equal(FormWindowState.Minimized, loaded.WindowState)
            End Using
        Finally
            File.Delete(fileName)
        End Try
    End Sub
End Class

Public Class ListViewSettingsTests
    <Fact>
    Public Sub SetupThenSaveAndLoadRestoreColumnsAndFlags()
        Dim fileName As String = Path.Combine(SettingsFolder, "SettingsTestList.xml")
        Try
            Using saved As New Windows.Forms.ListView() With {.Name = "SettingsTestList"}
                ' Setup alone must switch to Details view with full-row select and the selection
                ' kept visible.
                WindowsForms.Framework.ListView.Setup(saved)
                Assert.Equal(View.Details, saved.View)
                Assert.True(saved.FullRowSelect)
                Assert.False(saved.HideSelection)
                saved.Columns.Add("Title", 120, HorizontalAlignment.Left)
                saved.Columns.Add("Length", 60, HorizontalAlignment.Right)
                saved.GridLines = True
                saved.CheckBoxes = True
                WindowsForms.Framework.ListView.Save(saved)
            End Using
            Using loaded As New Windows.Forms.ListView() With {.Name = "SettingsTestList"}
                ' The loaded list starts with an extra column that Load must replace, leaving
                ' exactly the two saved columns.
                loaded.Columns.Add("Designer column")
                WindowsForms.Framework.ListView.Load(loaded)
                Assert.Equal(2, loaded.Columns.Count)
                Assert.Equal("Length", loaded.Columns(1).Text)
                Assert.Equal(60, loaded.Columns(1).Width)
                Assert.Equal(HorizontalAlignment.Right, loaded.Columns(1).TextAlign)
                ' Restored columns are named from the list's Name and their index, so the second
                ' column is SettingsTestListColumn1.
                Assert.Equal("SettingsTestListColumn1", loaded.Columns(1).Name)
                Assert.True(loaded.GridLines)
                Assert.True(loaded.CheckBoxes)
                Assert.False(loaded.HideSelection)
            End Using
        Finally
            File.Delete(fileName)
        End Try
    End Sub
End Class
