Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

''' <summary>
''' Editor of the About properties: its [...] button in a property grid opens a dialog that shows
''' the About text. The value is returned unchanged.
''' </summary>
Public Class AboutBoxEditor
    Inherits UITypeEditor

    ''' <summary>
    ''' Modal makes the property grid show the [...] button and call EditValue when it is pressed.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        ' The grid supplies the editor service, and ShowDialog goes through it so the grid owns
        ' the dialog while it is open.
        Dim editorService As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        ' All three controls are disposed once the dialog closes, so each press builds a fresh
        ' dialog.
        Using dialog As New Form(), text As New Label(), ok As New Button()
            dialog.Text = "About"
            dialog.FormBorderStyle = FormBorderStyle.FixedDialog
            dialog.MinimizeBox = False
            dialog.MaximizeBox = False
            dialog.ShowInTaskbar = False
            dialog.ClientSize = New Size(320, 100)
            text.Text = CStr(value)
            text.TextAlign = ContentAlignment.MiddleCenter
            text.Dock = DockStyle.Fill
            ok.Text = "OK"
            ok.DialogResult = DialogResult.OK
            ' OK is added after the label, so it docks first along the bottom and the label fills
            ' what is left.
            ok.Dock = DockStyle.Bottom
            ' Enter presses OK, and OK's DialogResult closes the dialog.
            dialog.AcceptButton = ok
            dialog.Controls.AddRange(New Control() {text, ok})
            editorService.ShowDialog(dialog)
        End Using
        Return value
    End Function
End Class
