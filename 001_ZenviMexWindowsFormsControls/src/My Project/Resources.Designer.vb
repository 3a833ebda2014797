Namespace My.Resources

    ''' <summary>
    ''' The part's images, read from Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ZenviMex.WindowsForms.Controls.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ChevronLess() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ChevronLess"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ChevronLessHovered() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ChevronLessHovered"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ChevronLessPressed() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ChevronLessPressed"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ChevronMore() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ChevronMore"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ChevronMoreHovered() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ChevronMoreHovered"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ChevronMorePressed() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ChevronMorePressed"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
