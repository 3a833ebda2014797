' Groups Windows helpers for a version check, an administrator check, relaunching the program
' elevated, and extending the glass frame into a form's client area. TurnOnGlass relies on IsVista
' and the two dwmapi.dll imports. RestartElevated asks the shell for an elevated copy and then
' ends the running instance.
Imports System.Security.Principal
Imports System.Windows.Forms
Imports System.Runtime.InteropServices


Public Class WindowsVista
  Private Structure MARGINS
    Public cxLeftWidth As Integer
    Public cxRightWidth As Integer
    Public cyTopHeight As Integer
    Public cyBottomHeight As Integer
  End Structure

  <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Always), System.ComponentModel.ReadOnlyAttribute(True), System.ComponentModel.BrowsableAttribute(True)> _
  Public Shared ReadOnly Property IsVista() As [Boolean]
    Get
      ' Major version 6 and above counts, so every later Windows version also returns True.
      Return Environment.OSVersion.Platform = PlatformID.Win32NT And Environment.OSVersion.Version.Major >= 6
    End Get
  End Property

  <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Always), System.ComponentModel.ReadOnlyAttribute(True), System.ComponentModel.BrowsableAttribute(True)> _
  Public Shared ReadOnly Property IsAdmin() As [Boolean]
    Get
      Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent()
      Dim principal As New WindowsPrincipal(identity)
      Dim result As Boolean = principal.IsInRole(WindowsBuiltInRole.Administrator)
      Try
          identity.Dispose()
      Catch ex As System.Exception
      Finally
        identity = Nothing
        principal = Nothing
      End Try

      Return result
    End Get
  End Property

  Public Shared Sub RestartElevated()
    Dim startInfo As New System.Diagnostics.ProcessStartInfo()
    ' Element 0 of the command line is the program itself, so it is skipped; each remaining
    ' argument is wrapped in quotes to keep its spaces, so the arguments a and "b c" are passed on
    ' as "a" "b c".
    startInfo.Arguments = String.Join(" ", Environment.GetCommandLineArgs().Skip(1).Select(Function(arg) """" & arg & """"))
    startInfo.FileName = Application.ExecutablePath
    ' The runas verb requests elevation and only works with UseShellExecute set to True.
    startInfo.Verb = "runas"
    startInfo.UseShellExecute = True
    startInfo.WorkingDirectory = IO.Path.GetDirectoryName(Application.ExecutablePath)

    Try
      System.Diagnostics.Process.Start(startInfo)
    Catch ex As System.Exception
      'Nothing
    End Try

    ' The current instance exits whether or not the new one started, including when the elevation
    ' prompt is declined and Process.Start throws.
    Application.Exit()
  End Sub

  <DllImport("dwmapi.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
  Private Shared Function DwmExtendFrameIntoClientArea(ByVal hWnd As IntPtr, ByRef marg As MARGINS) As Integer
  End Function

  <DllImport("dwmapi.dll", PreserveSig:=False)> _
  Private Shared Function DwmIsCompositionEnabled() As Boolean
  End Function

  Public Shared Sub TurnOnGlass(ByVal handle As IntPtr, ByVal clientRect As Rectangle)
    ' AndAlso keeps dwmapi.dll from being called on versions below 6, where it does not exist.
    If IsVista AndAlso DwmIsCompositionEnabled() Then
      Dim margin As MARGINS = Nothing
      ' The rectangle's fields serve as four margin thicknesses, not as a position and size: New
      ' Rectangle(10, 30, 10, 20) gives left 10, top 30, right 10 and bottom 20.
      margin.cyTopHeight = clientRect.Top
      margin.cxLeftWidth = clientRect.Left
      margin.cxRightWidth = clientRect.Width
      margin.cyBottomHeight = clientRect.Height
      DwmExtendFrameIntoClientArea(handle, margin)
    End If
  End Sub
End Class
