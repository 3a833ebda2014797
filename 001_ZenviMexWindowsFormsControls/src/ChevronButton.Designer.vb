Partial Class ChevronButton
    Inherits System.Windows.Forms.Button

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        SuspendLayout()
        '
        'ChevronButton
        '
        BackColor = System.Drawing.Color.Transparent
        FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        FlatAppearance.BorderSize = 0
        FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        FlatStyle = System.Windows.Forms.FlatStyle.Flat
        ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Visible = True
        ResumeLayout(False)
    End Sub

End Class
