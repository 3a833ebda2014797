' Holds the program-wide docking and toolbar look: a color scheme plus two layout strings, kept in
' shared fields. Load reads these values from an XML file in the all-users application data
' folder, and Save writes them there. Both go through the nested DivElementsSettings object.
' GetRenderer turns the current scheme into a SandBar or SandDock renderer, so Load (or a Theme
' change) must come before renderers are created if they are to reflect it. The namespaces below
' hold per-scheme color tables that share one gradient-fill routine.
Imports TD.SandBar

''' <summary>
''' All members are Shared, so every form in the process sees the same theme and layouts until they
''' are changed or reloaded.
''' </summary>
Public Class DivElements
    ''' <summary>
    ''' Read by GetRenderer each time it is called, so changing it affects only renderers created
    ''' afterwards.
    ''' </summary>
    Public Shared Property Theme() As Office2007ColorScheme
        Get
            Return _Theme
        End Get
        Set(ByVal value As Office2007ColorScheme)
            _Theme = value
        End Set
    End Property
    ''' <summary>
    ''' Blue is what GetRenderer uses when no settings file has been loaded.
    ''' </summary>
    Private Shared _Theme As Office2007ColorScheme = Office2007ColorScheme.Blue
    ''' <summary>
    ''' Opaque layout text that is only stored and round-tripped here; this class never parses it.
    ''' </summary>
    Public Shared Property SandBarLayout() As String
        Get
            Return _SandBarLayout
        End Get
        Set(ByVal value As String)
            _SandBarLayout = value
        End Set
    End Property
    ''' <summary>
    ''' Stays empty until Load finds a file or a caller assigns it.
    ''' </summary>
    Private Shared _SandBarLayout As String = ""
    Public Shared Property SandDockLayout() As String
        Get
            Return _SandDockLayout
        End Get
        Set(ByVal value As String)
            _SandDockLayout = value
        End Set
    End Property
    Private Shared _SandDockLayout As String = ""
    ''' <summary>
    ''' A missing file returns at once and leaves all three shared values as they were. A failed
    ''' read shows the exception text in a message box and also leaves them unchanged, because o is
    ''' still Nothing.
    ''' </summary>
    Public Shared Sub Load()
        Dim sInCfg As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData, "DivElementsSettings.xml")
        ' Without this check, a first run with no saved file would go into the catch and show an
        ' error box.
        If IO.File.Exists(sInCfg) = False Then Return
        Dim o As DivElementsSettings = Nothing
        Try
            ' The XmlSerializer helper takes a file path and a type. Its result is cast back to
            ' the nested settings type.
            o = CType(XmlSerializer.Deserialize(sInCfg, GetType(DivElementsSettings)), DivElementsSettings)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        ' The three values are copied only after a successful read, so a partly failed load never
        ' mixes old and new values.
        If Not o Is Nothing Then
            _SandBarLayout = o.SandBarLayout
            _SandDockLayout = o.SandDockLayout
            _Theme = o.Theme
        End If
        o = Nothing
    End Sub
    ''' <summary>
    ''' Same as Load() but per-name: with name "Main" the path ends in
    ''' "Main_DivElementsSettings.xml". This lets several forms or layouts keep separate files
    ''' beside the unnamed one.
    ''' </summary>
    Public Shared Sub Load(ByVal name As String)
        Dim sInCfg As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData, name & "_DivElementsSettings.xml")
        If IO.File.Exists(sInCfg) = False Then Return
        Dim o As DivElementsSettings = Nothing
        Try
            o = CType(XmlSerializer.Deserialize(sInCfg, GetType(DivElementsSettings)), DivElementsSettings)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        If Not o Is Nothing Then
            _SandBarLayout = o.SandBarLayout
            _SandDockLayout = o.SandDockLayout
            _Theme = o.Theme
        End If
        o = Nothing
    End Sub
    ''' <summary>
    ''' Writes the current shared values to the unnamed file that Load() reads. Any exception is
    ''' reported in a message box rather than passed to the caller.
    ''' </summary>
    Public Shared Sub Save()
        Dim sOutCfg As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData, "DivElementsSettings.xml")
        ' The nested instance type carries the three shared values so they can be written as one
        ' object.
        Dim os As New DivElementsSettings()
        os.SandBarLayout = _SandBarLayout
        os.SandDockLayout = _SandDockLayout
        os.Theme = _Theme
        Try
            ' Uses the same helper and type as Load, so a file written here can be read back by
            ' Load().
            XmlSerializer.Serialize(sOutCfg, GetType(DivElementsSettings), os)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        os = Nothing
    End Sub
    ''' <summary>
    ''' Pairs with Load(name): the same name gives the same "name_DivElementsSettings.xml" path.
    ''' </summary>
    Public Shared Sub Save(ByVal name As String)
        Dim sOutCfg As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData, name & "_DivElementsSettings.xml")
        Dim os As New DivElementsSettings()
        os.SandBarLayout = _SandBarLayout
        os.SandDockLayout = _SandDockLayout
        os.Theme = _Theme
        Try
            XmlSerializer.Serialize(sOutCfg, GetType(DivElementsSettings), os)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        os = Nothing
    End Sub
    ''' <summary>
    ''' Returns Object because the SandBar and SandDock renderers have no common type here, so
    ''' callers must cast to the type their control expects.
    ''' </summary>
    Public Shared Function GetRenderer(ByVal rt As RendererType) As Object
        Dim o As Object = Nothing
        Select Case rt
            Case RendererType.SandBar
                o = New TD.SandBar.Office2007Renderer
                ' The SandBar renderer takes the scheme directly as a property.
                CType(o, TD.SandBar.Office2007Renderer).ColorScheme = _Theme
            Case RendererType.SandDock
                ' SandDock has no scheme property, so one renderer class is chosen per scheme. Any
                ' scheme value other than these three leaves o as Nothing.
                Select Case _Theme
                    Case Office2007ColorScheme.Black
                        o = New SandDock2007BlackRenderer
                    Case Office2007ColorScheme.Blue
                        o = New SandDock2007BlueRenderer
                    Case Office2007ColorScheme.Silver
                        o = New SandDock2007SilverRenderer
                End Select
        End Select
        ' Nothing is returned for an rt value outside the enum and for the unmatched SandDock case
        ' above.
        Return o
    End Function
    ''' <summary>
    ''' Selects which control suite GetRenderer builds for.
    ''' </summary>
    Public Enum RendererType
        SandBar = 0
        SandDock = 1
    End Enum
    ''' <summary>
    ''' Instance mirror of the outer shared values; its defaults (Blue, empty strings) match them,
    ''' so a file lacking a value loads the same default.
    ''' </summary>
    <Serializable()> _
    Public Class DivElementsSettings
        Public Property Theme() As Office2007ColorScheme
            Get
                Return _Theme
            End Get
            Set(ByVal value As Office2007ColorScheme)
                _Theme = value
            End Set
        End Property
        Private _Theme As Office2007ColorScheme = Office2007ColorScheme.Blue
        Public Property SandBarLayout() As String
            Get
                Return _SandBarLayout
            End Get
            Set(ByVal value As String)
                _SandBarLayout = value
            End Set
        End Property
        Private _SandBarLayout As String = ""
        Public Property SandDockLayout() As String
            Get
                Return _SandDockLayout
            End Get
            Set(ByVal value As String)
                _SandDockLayout = value
            End Set
        End Property
        Private _SandDockLayout As String = ""
    End Class
End Class
Namespace Office2007ColorSchemes
    ''' <summary>
    ''' Base for the scheme color tables below, giving all of them one shared gradient painter.
    ''' </summary>
    Public Class Office2007Base
        ''' <summary>
        ''' Fills bounds with a linear gradient from color1 to color2 in the given direction. With
        ''' useBlend True, the blend changes how far along the gradient each point sits.
        ''' </summary>
        Public Shared Sub DrawGradientBackground(ByVal g As System.Drawing.Graphics, ByVal bounds As Rectangle, ByVal mode As System.Drawing.Drawing2D.LinearGradientMode, ByVal useBlend As Boolean, ByVal color1 As Color, ByVal color2 As Color)
            Using brush As New System.Drawing.Drawing2D.LinearGradientBrush(bounds, color1, color2, mode)
                If (useBlend) Then
                    ' Factor 0 means color1 and 1 means color2. Positions are fractions of the
                    ' gradient length. Here the color moves from pure color1 at 0 to halfway at
                    ' 0.35, then jumps straight to pure color2 at that same position.
                    Dim blend As New System.Drawing.Drawing2D.Blend(4)
                    blend.Positions(0) = 0
                    blend.Factors(0) = 0
                    blend.Positions(1) = 0.35F
                    blend.Factors(1) = 0.5F
                    ' Repeating 0.35 with a new factor makes a hard step rather than a smooth
                    ' ramp. For a 100-pixel-tall vertical fill, the step falls at pixel 35.
                    blend.Positions(2) = 0.35F
                    blend.Factors(2) = 1
                    blend.Positions(3) = 1
                    ' After the step, the color eases back from color2 to 60 percent of the way at
                    ' the far end.
                    blend.Factors(3) = 0.6F
                    brush.Blend = blend
                End If

                ' The brush is disposed by the Using block, so the fill must happen inside it.
                g.FillRectangle(brush, bounds)
            End Using
        End Sub
    End Class
    ''' <summary>
    ''' Each scheme class declares the same set of Shared color field names, so drawing code can
    ''' switch schemes by switching the class it reads from.
    ''' </summary>
    Public Class Blue
        Inherits Office2007Base
        Public Shared ActionsButtonColor1 As Color = Color.FromArgb(255, 215, 232, 255)
        Public Shared ActionsButtonColor2 As Color = Color.FromArgb(255, 111, 157, 217)
        Public Shared BackgroundColor As Color = Color.FromArgb(255, 242, 242, 242)
        Public Shared BackgroundGradientColor1 As Color = Color.FromArgb(255, 179, 204, 236)
        Public Shared BackgroundGradientColor2 As Color = Color.FromArgb(255, 101, 145, 204)
        Public Shared BorderColor As Color = Color.FromArgb(255, 111, 157, 217)
        Public Shared ContainerBarBackgroundColor1 As Color = Color.FromArgb(255, 191, 219, 255)
        Public Shared ContainerBarBackgroundColor2 As Color = Color.FromArgb(255, 191, 219, 255)
        ''' <summary>
        ''' Alpha 0 makes this border fully transparent, so drawing it leaves no visible line.
        ''' </summary>
        Public Shared ContainerBarBorderColor As Color = Color.FromArgb(0, 255, 255, 255)
        Public Shared ContainerBarToolBarBackgroundColor As Color = Color.FromArgb(255, 184, 207, 233)
        Public Shared FormCaptionBackColor As Color = Color.FromArgb(255, 55, 100, 160)
        Public Shared FormCaptionForeColor As Color = Color.FromArgb(255, 255, 255, 255)
        Public Shared GrabHandleColor As Color = Color.FromArgb(255, 111, 157, 217)
        Public Shared HighlightBorderColor As Color = Color.FromArgb(255, 255, 189, 105)
        Public Shared MenuBackgroundColor As Color = Color.FromArgb(255, 246, 246, 246)
        Public Shared ShadowColor As Color = Color.FromArgb(255, 111, 157, 217)
        Public Shared StatusBarBackgroundColor As Color = Color.FromArgb(255, 240, 240, 240)
        Public Shared ToolBarGradientColor1 As Color = Color.FromArgb(255, 227, 239, 255)
        Public Shared ToolBarGradientColor2 As Color = Color.FromArgb(255, 177, 211, 255)
        Public Shared ToolBarSeparatorColor As Color = Color.FromArgb(255, 154, 198, 255)
    End Class
    ''' <summary>
    ''' Same field set as Blue with darker values; the fields are public and writable, so a change
    ''' here affects every user of this scheme.
    ''' </summary>
    Public Class Black
        Inherits Office2007Base
        Public Shared ActionsButtonColor1 As Color = Color.FromArgb(255, 178, 183, 191)
        Public Shared ActionsButtonColor2 As Color = Color.FromArgb(255, 76, 83, 92)
        Public Shared BackgroundColor As Color = Color.FromArgb(255, 242, 242, 242)
        Public Shared BackgroundGradientColor1 As Color = Color.FromArgb(255, 126, 126, 126)
        Public Shared BackgroundGradientColor2 As Color = Color.FromArgb(255, 13, 13, 13)
        Public Shared BorderColor As Color = Color.FromArgb(255, 76, 83, 92)
        Public Shared ContainerBarBackgroundColor1 As Color = Color.FromArgb(255, 83, 83, 83)
        Public Shared ContainerBarBackgroundColor2 As Color = Color.FromArgb(255, 83, 83, 83)
        Public Shared ContainerBarBorderColor As Color = Color.FromArgb(0, 255, 255, 255)
        Public Shared ContainerBarToolBarBackgroundColor As Color = Color.FromArgb(255, 158, 160, 160)
        Public Shared FormCaptionBackColor As Color = Color.FromArgb(255, 83, 83, 83)
        Public Shared FormCaptionForeColor As Color = Color.FromArgb(255, 255, 255, 255)
        Public Shared GrabHandleColor As Color = Color.FromArgb(255, 55, 60, 67)
        Public Shared HighlightBorderColor As Color = Color.FromArgb(255, 255, 189, 105)
        Public Shared MenuBackgroundColor As Color = Color.FromArgb(255, 246, 246, 246)
        Public Shared ShadowColor As Color = Color.FromArgb(255, 76, 83, 92)
        Public Shared StatusBarBackgroundColor As Color = Color.FromArgb(255, 240, 240, 240)
        Public Shared ToolBarGradientColor1 As Color = Color.FromArgb(255, 205, 208, 213)
        Public Shared ToolBarGradientColor2 As Color = Color.FromArgb(255, 148, 156, 166)
        Public Shared ToolBarSeparatorColor As Color = Color.FromArgb(255, 145, 153, 164)
    End Class
    ''' <summary>
    ''' Same field set again. Its background gradient runs from the lighter value to the darker one,
    ''' as in Blue.
    ''' </summary>
    Public Class Silver
        Inherits Office2007Base
        Public Shared ActionsButtonColor1 As Color = Color.FromArgb(255, 179, 178, 200)
        Public Shared ActionsButtonColor2 As Color = Color.FromArgb(255, 118, 116, 146)
        Public Shared BackgroundColor As Color = Color.FromArgb(255, 242, 242, 242)
        Public Shared BackgroundGradientColor1 As Color = Color.FromArgb(255, 204, 207, 216)
        Public Shared BackgroundGradientColor2 As Color = Color.FromArgb(255, 156, 160, 167)
        Public Shared BorderColor As Color = Color.FromArgb(255, 124, 124, 148)
        Public Shared ContainerBarBackgroundColor1 As Color = Color.FromArgb(255, 243, 243, 247)
        Public Shared ContainerBarBackgroundColor2 As Color = Color.FromArgb(255, 215, 215, 229)
        Public Shared ContainerBarBorderColor As Color = Color.FromArgb(0, 255, 255, 255)
        Public Shared ContainerBarToolBarBackgroundColor As Color = Color.FromArgb(255, 178, 183, 194)
        Public Shared FormCaptionBackColor As Color = Color.FromArgb(255, 122, 121, 153)
        Public Shared FormCaptionForeColor As Color = Color.FromArgb(255, 255, 255, 255)
        Public Shared GrabHandleColor As Color = Color.FromArgb(255, 84, 84, 117)
        Public Shared HighlightBorderColor As Color = Color.FromArgb(255, 255, 189, 105)
        Public Shared MenuBackgroundColor As Color = Color.FromArgb(255, 253, 250, 255)
        Public Shared ShadowColor As Color = Color.FromArgb(255, 118, 116, 146)
        Public Shared StatusBarBackgroundColor As Color = Color.FromArgb(255, 240, 240, 240)
        Public Shared ToolBarGradientColor1 As Color = Color.FromArgb(255, 243, 244, 250)
        Public Shared ToolBarGradientColor2 As Color = Color.FromArgb(255, 153, 151, 181)
        Public Shared ToolBarSeparatorColor As Color = Color.FromArgb(255, 110, 109, 143)
    End Class
End Namespace
Namespace Office2003ColorSchemes
    ''' <summary>
    ''' The Office2003 tables also inherit Office2007Base, so they reuse the same
    ''' DrawGradientBackground.
    ''' </summary>
    Public Class LunaBlue
        Inherits Office2007ColorSchemes.Office2007Base
        Public Shared ActionsButtonColor1 As Color = Color.FromArgb(255, 117, 166, 241)
        Public Shared ActionsButtonColor2 As Color = Color.FromArgb(255, 0, 53, 145)
        Public Shared BackgroundColor As Color = Color.FromArgb(255, 242, 242, 242)
        Public Shared BackgroundGradientColor1 As Color = Color.FromArgb(255, 158, 190, 245)
        Public Shared BackgroundGradientColor2 As Color = Color.FromArgb(255, 195, 218, 249)
        Public Shared BorderColor As Color = Color.FromArgb(255, 59, 97, 156)
        Public Shared ContainerBarBackgroundColor1 As Color = Color.FromArgb(255, 221, 236, 254)
        Public Shared ContainerBarBackgroundColor2 As Color = Color.FromArgb(255, 74, 122, 201)
        ''' <summary>
        ''' Unlike the Office2007 tables, this border color is opaque (alpha 255), so the border is
        ''' drawn.
        ''' </summary>
        Public Shared ContainerBarBorderColor As Color = Color.FromArgb(255, 185, 212, 249)
        Public Shared ContainerBarToolBarBackgroundColor As Color = Color.FromArgb(255, 74, 122, 201)
        Public Shared FormCaptionBackColor As Color = Color.FromArgb(255, 42, 102, 201)
        Public Shared FormCaptionForeColor As Color = Color.FromArgb(255, 255, 255, 255)
        Public Shared GrabHandleColor As Color = Color.FromArgb(255, 39, 65, 118)
        Public Shared HighlightBorderColor As Color = Color.FromArgb(255, 0, 0, 128)
        Public Shared MenuBackgroundColor As Color = Color.FromArgb(255, 246, 246, 246)
        Public Shared ShadowColor As Color = Color.FromArgb(255, 0, 53, 145)
        Public Shared StatusBarBackgroundColor As Color = Color.FromArgb(255, 240, 240, 240)
        Public Shared ToolBarGradientColor1 As Color = Color.FromArgb(255, 221, 236, 254)
        Public Shared ToolBarGradientColor2 As Color = Color.FromArgb(255, 129, 169, 226)
        Public Shared ToolBarSeparatorColor As Color = Color.FromArgb(255, 106, 140, 203)
    End Class
    Public Class LunaOlive
        Inherits Office2007ColorSchemes.Office2007Base
        Public Shared ActionsButtonColor1 As Color = Color.FromArgb(255, 176, 194, 140)
        Public Shared ActionsButtonColor2 As Color = Color.FromArgb(255, 96, 119, 107)
        Public Shared BackgroundColor As Color = Color.FromArgb(255, 242, 242, 242)
        Public Shared BackgroundGradientColor1 As Color = Color.FromArgb(255, 217, 217, 167)
        Public Shared BackgroundGradientColor2 As Color = Color.FromArgb(255, 242, 240, 228)
        Public Shared BorderColor As Color = Color.FromArgb(255, 96, 128, 88)
        Public Shared ContainerBarBackgroundColor1 As Color = Color.FromArgb(255, 243, 242, 231)
        Public Shared ContainerBarBackgroundColor2 As Color = Color.FromArgb(255, 159, 171, 128)
        Public Shared ContainerBarBorderColor As Color = Color.FromArgb(255, 255, 255, 255)
        Public Shared ContainerBarToolBarBackgroundColor As Color = Color.FromArgb(255, 116, 134, 94)
        Public Shared FormCaptionBackColor As Color = Color.FromArgb(255, 116, 134, 94)
        Public Shared FormCaptionForeColor As Color = Color.FromArgb(255, 255, 255, 255)
        Public Shared GrabHandleColor As Color = Color.FromArgb(255, 81, 94, 51)
        Public Shared HighlightBorderColor As Color = Color.FromArgb(255, 63, 93, 56)
        Public Shared MenuBackgroundColor As Color = Color.FromArgb(255, 244, 244, 238)
        Public Shared ShadowColor As Color = Color.FromArgb(255, 96, 119, 107)
        Public Shared StatusBarBackgroundColor As Color = Color.FromArgb(255, 240, 240, 240)
        Public Shared ToolBarGradientColor1 As Color = Color.FromArgb(255, 244, 247, 222)
        Public Shared ToolBarGradientColor2 As Color = Color.FromArgb(255, 183, 198, 145)
        Public Shared ToolBarSeparatorColor As Color = Color.FromArgb(255, 96, 128, 88)
    End Class
    Public Class LunaSilver
        Inherits Office2007ColorSchemes.Office2007Base
        ''' <summary>
        ''' Several values here equal the Silver table above, such as the action button and toolbar
        ''' separator colors; the two classes are separate, so editing one does not change the
        ''' other.
        ''' </summary>
        Public Shared ActionsButtonColor1 As Color = Color.FromArgb(255, 179, 178, 200)
        Public Shared ActionsButtonColor2 As Color = Color.FromArgb(255, 118, 116, 146)
        Public Shared BackgroundColor As Color = Color.FromArgb(255, 242, 242, 242)
        Public Shared BackgroundGradientColor1 As Color = Color.FromArgb(255, 215, 215, 229)
        Public Shared BackgroundGradientColor2 As Color = Color.FromArgb(255, 243, 243, 247)
        Public Shared BorderColor As Color = Color.FromArgb(255, 124, 124, 148)
        Public Shared ContainerBarBackgroundColor1 As Color = Color.FromArgb(255, 238, 238, 244)
        Public Shared ContainerBarBackgroundColor2 As Color = Color.FromArgb(255, 162, 162, 181)
        Public Shared ContainerBarBorderColor As Color = Color.FromArgb(255, 255, 255, 255)
        Public Shared ContainerBarToolBarBackgroundColor As Color = Color.FromArgb(255, 122, 121, 153)
        Public Shared FormCaptionBackColor As Color = Color.FromArgb(255, 122, 121, 153)
        Public Shared FormCaptionForeColor As Color = Color.FromArgb(255, 255, 255, 255)
        Public Shared GrabHandleColor As Color = Color.FromArgb(255, 84, 84, 117)
        Public Shared HighlightBorderColor As Color = Color.FromArgb(255, 75, 75, 111)
        Public Shared MenuBackgroundColor As Color = Color.FromArgb(255, 253, 250, 255)
        Public Shared ShadowColor As Color = Color.FromArgb(255, 118, 116, 146)
        Public Shared StatusBarBackgroundColor As Color = Color.FromArgb(255, 240, 240, 240)
        Public Shared ToolBarGradientColor1 As Color = Color.FromArgb(255, 243, 244, 250)
        Public Shared ToolBarGradientColor2 As Color = Color.FromArgb(255, 140, 138, 172)
        Public Shared ToolBarSeparatorColor As Color = Color.FromArgb(255, 110, 109, 143)
    End Class
End Namespace
