Imports System.ComponentModel

''' <summary>
''' Label whose constructor enlarges whatever font it starts with by a third and applies the
''' headline colour from VistaColors.
''' </summary>
<ToolboxItem(True), ToolboxItemFilter("System.Windows.Forms")> _
Public Class VistaHeadlineLabel
    Inherits Label

    Sub New()
        ' Dividing the size in points by 0.75 enlarges the inherited font by a third; 9 pt becomes
        ' 12 pt.
        Dim fnt As New System.Drawing.Font(Font.FontFamily, Me.Font.SizeInPoints / 0.75F, _
                            System.Drawing.FontStyle.Regular, _
                            System.Drawing.GraphicsUnit.Point)
        ' The style is forced to Regular, so an inherited bold or italic font loses that style.
        Me.Font = fnt
        Me.ForeColor = VistaColors.HeadlineForeColor
    End Sub

    Private Sub InitializeComponent()
        '
        'VistaHeadlineLabel
        '
        Me.SuspendLayout()
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = VistaColors.HeadlineForeColor
        Me.ResumeLayout(False)

    End Sub
End Class
