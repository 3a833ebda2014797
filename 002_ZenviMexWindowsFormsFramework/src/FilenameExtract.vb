' Splits a media-style file name into an optional leading disc number, an artist and a title, and
' records the file's folder, name, size and creation time. The constructor stores the disc-number
' flag and then calls ParseFilename, which fills every field, using CaseConvertField for artist
' and title. The properties only read or overwrite those values afterwards. SafeFileName stands
' apart and turns any text into something usable in a file name.
Imports System.IO
Imports System.String

Public Class FilenameExtract
    Private _UseDiscNo As Boolean = True
    Private _Artist As String = ""
    Private _DiscNo As String = ""
    Private _Filename As String = ""
    Private _FilePath As String = ""
    Private _FileLength As Long = 0
    Private _FileDateTime As DateTime
    Private _Title As String = ""

    Public Sub New(ByVal filename As String, ByVal UseDiscNo As Boolean)
        _UseDiscNo = UseDiscNo
        ParseFilename(filename)
    End Sub
    
    ''' <summary>
    ''' Applies proper case, then upper-cases any character that follows "Mc", so "john mcdonald"
    ''' becomes "John Mcdonald" and then "John McDonald"; the match is case-sensitive.
    ''' </summary>
    Private Function CaseConvertField(ByVal field As String) As String
        Dim results As String
        Dim s As String = StrConv(field, VbStrConv.ProperCase)

        results = ""
        For x As Integer = 0 To s.Length - 1
            If x >= 2 Then
                If s.Substring(x - 2, 2) = "Mc" Then
                    results += s.Substring(x, 1).ToUpper(System.Globalization.CultureInfo.CurrentCulture)
        Else
          results += s.Substring(x, 1)
        End If
      ElseIf x < 2 Then
        results += s.Substring(x, 1)
      End If
    Next

    Return results
  End Function

  Private Sub ParseFilename(ByVal sourceFile As String)
    ' The extension is dropped and underscores become spaces, so
    ' "abc123_-_john_mcdonald_-_song.mp3" becomes "abc123 - john mcdonald - song".
    Dim baseName As String = System.IO.Path.GetFileNameWithoutExtension(System.IO.Path.GetFileName(sourceFile)).Replace("_", " ")
    Dim titleText As String = ""
    Dim f As FileInfo
    
    _Artist = ""
    _DiscNo = ""
    _Filename = ""
    _FilePath = ""
    _Title = ""
        
    '---get the total length
    f = New Io.FileInfo(sourceFile)
    ' FileInfo.Length throws if the file does not exist, so the path must name an existing file.
    _FileLength = f.Length
    _FilePath = Io.Path.GetDirectoryName(sourceFile)
    _Filename = Io.Path.GetFileName(sourceFile)
    _FileDateTime = f.CreationTime
    ' Removes the drive prefix, e.g. "C:\Music" becomes "\Music". UNC paths, and a folder name
    ' shorter than two characters such as the empty one of a bare file name, are left as they are.
    If _FilePath.Length > 1 AndAlso _FilePath.Substring(1, 1) = ":" Then _FilePath = _FilePath.Substring(2)
        
        ' A name without any space is not split, so artist, disc number and title stay empty.
        If baseName.IndexOf(" ") > -1 Then
            If _UseDiscNo Then
                ' The first word becomes the upper-case disc number, "ABC123" in the example, and
                ' the rest, "- john mcdonald - song", becomes the title text.
                _DiscNo = baseName.Substring(0, baseName.IndexOf(" ")).Trim.ToUpper(System.Globalization.CultureInfo.CurrentCulture)
                titleText = baseName.Substring(baseName.IndexOf(" ")).Trim
            Else
                titleText = baseName.Trim
            End If
            ' A separator right after the disc number is dropped, leaving "john mcdonald - song".
            If titleText.StartsWith("- ") Then
                titleText = titleText.Substring(2)
            End If
            titleText = StrConv(titleText, VbStrConv.ProperCase)
            
            ' Artist and title are split at the first " - ", giving Artist "John McDonald" and
            ' Title "Song"; with no such separator both stay empty.
            If titleText.IndexOf(" - ") > -1 Then
                _Artist = CaseConvertField(titleText.Substring(0, titleText.IndexOf(" - ")).Trim)
                _Title = CaseConvertField(titleText.Substring(titleText.IndexOf(" - ") + 3).Trim)
            End If
            
            ' In disc-number mode a first word shorter than six characters voids the result and
            ' sets FileLength to 0; "abc123" has six and is kept, while "cd1" would be cleared.
            If _UseDiscNo And _DiscNo.Length < 6 Then
                _FileLength = 0
                _DiscNo = ""
                _Artist = ""
                _Title = ""
            End If
        End If

        f = Nothing
    End Sub

    Public Property Artist() As String
        Get
            Return _Artist
        End Get
        Set(ByVal value As String)
            _Artist = value
        End Set
    End Property

    Public Property DiscNo() As String
        Get
            Return _DiscNo
        End Get
        Set(ByVal value As String)
            _DiscNo = value
        End Set
    End Property

    Public Property Filename() As String
        Get
            Return _Filename
        End Get
        Set(ByVal value As String)
            _Filename = value
        End Set
    End Property

    Public Property FilePath() As String
        Get
            Return _FilePath
        End Get
        Set(ByVal value As String)
            _FilePath = value
        End Set
    End Property

    Public Property FileLength() As Long
        Get
            Return _FileLength
        End Get
        Set(ByVal value As Long)
            _FileLength = value
        End Set
    End Property

    Public Property FileDateTime() As DateTime
        Get
            Return _FileDateTime
        End Get
        Set(ByVal value As DateTime)
            _FileDateTime = value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces each of \ / : * ? " &lt; &gt; | % with a hyphen, so "Rock/Pop: Live?" becomes
    ''' "Rock-Pop- Live-"; null or empty input is returned as it is.
    ''' </summary>
    Public Shared Function SafeFileName(ByVal str As String) As String
        If String.IsNullOrEmpty(str) Then Return str

        Dim c As Char = "-"c

        str = str.Replace("\"c, c)
        str = str.Replace("/"c, c)
        str = str.Replace(":"c, c)
        str = str.Replace("*"c, c)
        str = str.Replace("?"c, c)
        str = str.Replace(""""c, c)
        str = str.Replace("<"c, c)
        str = str.Replace(">"c, c)
        str = str.Replace("|"c, c)
        str = str.Replace("%"c, c)

        Return str
    End Function
End Class
