' Saves and restores a form's location, size and window state as XML in the all-users application
' data folder, with one file per form name. Load and Save both go through one shared FormSettings
' instance. Load replaces that instance with what it read, and Save copies the form's current
' values into it before writing.
Imports System.IO

Public Class Forms

    <Serializable()> _
    Public Class FormSettings
        Public Property Size() As Size
        Public Property Position() As Point
        Public Property WindowState() As FormWindowState
    End Class

    Public Shared Sub Load(ByRef form1 As Form)
        Dim FileName As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData, form1.Name & "_FormSettings.xml")

        If File.Exists(FileName) = False Then
            Exit Sub
        End If

        Dim savedSettings As FormSettings = Nothing

        Try
            ' A missing file returns early; a file that cannot be read is reported in a message
            ' box and the form keeps its current bounds.
            savedSettings = XmlSerializer.Deserialize(FileName, GetType(FormSettings))
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        End Try


        If (savedSettings Is Nothing) = False Then
            _Settings = savedSettings
            form1.Location = savedSettings.Position
            form1.Size = savedSettings.Size
            form1.WindowState = savedSettings.WindowState
        End If
    End Sub
    Public Shared Sub Save(ByRef form1 As Form)
        Dim FileName As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData, form1.Name & "_FormSettings.xml")

        ' The shared constructor has already created the instance, so Save works even if Load
        ' never ran or found no file.
        _Settings.Position = form1.Location
        _Settings.Size = form1.Size
        _Settings.WindowState = form1.WindowState()

        Try
            XmlSerializer.Serialize(FileName, GetType(FormSettings), _Settings)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Public Shared Property Settings() As FormSettings
        Get
            Return _Settings
        End Get
        Set(ByVal value As FormSettings)
            _Settings = value
        End Set
    End Property

    Private Shared _Settings As FormSettings = Nothing

    Shared Sub New()
        _Settings = New FormSettings
    End Sub
End Class
