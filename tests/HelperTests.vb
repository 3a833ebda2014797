Imports System.Diagnostics
Imports System.Xml

Public Class FilenameExtractTests
    Implements IDisposable

    ''' <summary>
    ''' Each test's class instance creates the temp folder, and Dispose removes it.
    ''' </summary>
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "FilenameExtractTests")).FullName

    Private Function Extract(ByVal name As String, ByVal useDiscNo As Boolean) As FilenameExtract
        Dim fileName As String = Path.Combine(folder, name)
        ' Writing five characters gives every test file a FileLength of 5, the last field that
        ' Fields returns.
        File.WriteAllText(fileName, "12345")
        Return New FilenameExtract(fileName, useDiscNo)
    End Function

    ''' <summary>
    ''' Disc number, artist, title and length, joined by bars.
    ''' </summary>
    Private Shared Function Fields(ByVal parsed As FilenameExtract) As String
        Return String.Join("|", parsed.DiscNo, parsed.Artist, parsed.Title, parsed.FileLength)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit disposes the class after each test, so each test's files are deleted along with
        ' the folder.
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub SplitsDiscArtistAndTitleWithAndWithoutDiscNumbers()
        Dim withDisc As FilenameExtract = Extract("abc123_-_the_band - a_song.mp3", True)
        ' With disc numbers on, the first part becomes the upper-case disc number ABC123,
        ' underscores become spaces and each word is capitalised.
        Assert.Equal("ABC123|The Band|A Song|5", Fields(withDisc))
        Assert.Equal("abc123_-_the_band - a_song.mp3", withDisc.Filename)
        ' With disc numbers off, the part before the dash is the artist and DiscNo stays empty.
        Assert.Equal("|The Band|A Song|5", Fields(Extract("the_band - a_song.mp3", False)))
        ' A bare file name is read from the current folder.
        Dim current As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = folder
        Try
            Assert.Equal("|The Band|A Song|5", Fields(New FilenameExtract("the_band - a_song.mp3", False)))
        Finally
            ' The current folder is restored in Finally, so a failed assertion does not leave
            ' later tests running in the temp folder.
            Environment.CurrentDirectory = current
        End Try
    End Sub

    <Fact>
    Public Sub CapitalisesTheLetterAfterMc()
        ' Both names keep a capital letter after Mc, so mcbrides gives McBrides.
        Assert.Equal("|The McBrides|Old McDonald|5", Fields(Extract("the mcbrides - old mcdonald.mp3", False)))
    End Sub

    <Fact>
    Public Sub ADiscPrefixShorterThanSixClearsTheParsedFields()
        Dim parsed As FilenameExtract = Extract("ab12 - the band - a song.mp3", True)
        ' ab12 has four characters, fewer than six, so every parsed field is empty and FileLength
        ' is 0. Filename still holds the name.
        Assert.Equal("|||0", Fields(parsed))
        Assert.Equal("ab12 - the band - a song.mp3", parsed.Filename)
    End Sub

    <Fact>
    Public Sub SafeFileNameReplacesForbiddenCharacters()
        ' Each of / : ? % * < > and | becomes a dash, spaces and other characters stay, and an
        ' empty name stays empty.
        Assert.Equal("a-b- c- 50- -x-y-z-", FilenameExtract.SafeFileName("a/b: c? 50% *x<y>z|"))
        Assert.Equal("", FilenameExtract.SafeFileName(""))
    End Sub
End Class

Public Class ListViewComparerTests
    Private Shared Function Row(ByVal ParamArray cells() As String) As ListViewItem
        Return New ListViewItem(cells)
    End Function

    <Fact>
    Public Sub SortsListViewRowsByOneColumn()
        Using list As New Windows.Forms.ListView()
            ' CreateControl gives the list its window handle before the items are added and
            ' sorted.
            list.CreateControl()
            list.Items.AddRange(New ListViewItem() {Row("b", "10"), Row("a", "9"), Row("c", "100")})
            list.ListViewItemSorter = New ListViewComparer(1, SortOrder.Ascending)
            list.Sort()
            ' Sorting column 1 as numbers gives 9, 10, 100, where text order would give 10, 100,
            ' 9.
            Assert.Equal(New String() {"9", "10", "100"}, list.Items.Cast(Of ListViewItem).Select(Function(item) item.SubItems(1).Text).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ComparesNumbersDatesOrTextAndSwapsForDescending()
        Dim ascending As New ListViewComparer(0, SortOrder.Ascending)
        Dim descending As New ListViewComparer(0, SortOrder.Descending)
        Assert.True(ascending.Compare(Row("9"), Row("10")) < 0)
        ' N0 formats 1200 with the current culture's group separator, for example 1,200. It still
        ' compares as the number 1200, which is above 900.
        Assert.True(ascending.Compare(Row((1200).ToString("N0")), Row("900")) > 0)
        Assert.True(ascending.Compare(Row("2024-01-02"), Row("2023-12-31")) > 0)
        Assert.True(ascending.Compare(Row("apple"), Row("banana")) < 0)
        ' A number against text compares as text.
        Assert.True(ascending.Compare(Row("9"), Row("10a")) > 0)
        ' Descending turns each result round, so 9 now sorts after 10.
        Assert.True(descending.Compare(Row("9"), Row("10")) > 0)
        Assert.True(descending.Compare(Row("2024-01-02"), Row("2023-12-31")) < 0)
        Assert.True(descending.Compare(Row("apple"), Row("banana")) > 0)
        ' A row without the column sorts as empty text.
        Assert.True(New ListViewComparer(1, SortOrder.Ascending).Compare(Row("x"), Row("x", "a")) < 0)
    End Sub
End Class

Public Class LoggingTests
    <Fact>
    Public Sub WritesToThePerTypeLogOrAGivenFile()
        Dim logFile As String = Logging.GetLogFilename(EventLogEntryType.Warning)
        ' GetTempFileName creates an empty file, so the given file starts blank.
        Dim givenFile As String = Path.GetTempFileName()
        ' The warning log sits in SettingsFolder under a name built from the entry type.
        Assert.Equal(Path.Combine(SettingsFolder, "WarningLog.txt"), logFile)
        Try
            ' Deleting the log first means the file holds only what this test writes.
            File.Delete(logFile)
            Logging.Write("one", EventLogEntryType.Warning)
            Logging.WriteLine("two", EventLogEntryType.Warning)
            Logging.Write("three", EventLogEntryType.Warning)
            ' Write adds no line break and WriteLine ends the line, so the three calls give
            ' onetwo, a line break, then three.
            Assert.Equal("onetwo" & Environment.NewLine & "three", File.ReadAllText(logFile))

            Logging.WriteLine("given", EventLogEntryType.Error, givenFile)
            Logging.Write("more", EventLogEntryType.Error, givenFile)
            Assert.Equal("given" & Environment.NewLine & "more", File.ReadAllText(givenFile))
        Finally
            File.Delete(logFile)
            File.Delete(givenFile)
        End Try
    End Sub
End Class

Public Class WindowsVistaTests
    <Fact>
    Public Sub OffWindowsIsVistaIsFalseAndTurnOnGlassDoesNothing()
        ' IsVista must match the Windows NT 6 or later check made here. On any other system,
        ' TurnOnGlass is called on a real window handle and must return without throwing.
        Assert.Equal(Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major >= 6, WindowsVista.IsVista)
        If Not WindowsVista.IsVista Then
            Using f As New Form()
                WindowsVista.TurnOnGlass(f.Handle, New Rectangle(0, 30, 0, 0))
            End Using
        End If
        ' IsAdmin must agree with whether the current Windows identity is in the Administrators
        ' role.
        Assert.Equal(New Security.Principal.WindowsPrincipal(Security.Principal.WindowsIdentity.GetCurrent()).IsInRole(Security.Principal.WindowsBuiltInRole.Administrator), WindowsVista.IsAdmin)
    End Sub
End Class

Public Class XmlTests
    <Fact>
    Public Sub EscapeAndUnescapeRoundTrip()
        ' Escape turns <, & and > into entities and Unescape turns them back. Nothing passes
        ' through Escape as Nothing.
        Assert.Equal("a&lt;b&amp;c&gt;", XmlEscaper.Escape("a<b&c>"))
        Assert.Equal("a<b&c>", XmlEscaper.Unescape("a&lt;b&amp;c&gt;"))
        Assert.Null(XmlEscaper.Escape(Nothing))
    End Sub

    <Fact>
    Public Sub UnescapeOfMalformedInputThrows()
        ' A bare & and an element with no closing tag are malformed, and both make Unescape throw
        ' XmlException.
        Assert.Throws(Of XmlException)(Function() XmlEscaper.Unescape("a&b"))
        Assert.Throws(Of XmlException)(Function() XmlEscaper.Unescape("<open>"))
    End Sub

    <Fact>
    Public Sub SerializeAndDeserializeAFile()
        Dim fileName As String = Path.GetTempFileName()
        Try
            Dim settings As New Forms.FormSettings() With {.Size = New Size(3, 4), .Position = New Point(5, 6), .WindowState = FormWindowState.Maximized}
            ' Serialize returns True when it succeeds, and reading the file back must give the
            ' same size, position and window state.
            Assert.True(WindowsForms.Framework.XmlSerializer.Serialize(fileName, GetType(Forms.FormSettings), settings))
            Dim read As Forms.FormSettings = WindowsForms.Framework.XmlSerializer.Deserialize(fileName, GetType(Forms.FormSettings))
            Assert.Equal(New Size(3, 4), read.Size)
            Assert.Equal(New Point(5, 6), read.Position)
            Assert.Equal(FormWindowState.Maximized, read.WindowState)
        Finally
            File.Delete(fileName)
        End Try
    End Sub
End Class
