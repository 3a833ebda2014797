' Writes messages to text files through a TextWriterTraceListener that is opened, flushed and
' closed on each call, so no file stays open between calls. Without a file name, the file is
' chosen by entry type: Information goes to "InformationLog.txt" in the all-users application data
' folder, and Error goes to "ErrorLog.txt".
Imports System
Imports System.IO


Public Class Logging
    ''' <summary>
    ''' Write adds no line break, so consecutive Write calls run together on one line; WriteLine
    ''' ends each message with a line break.
    ''' </summary>
    Public Shared Sub Write(ByVal message As String)
        Write(message, System.Diagnostics.EventLogEntryType.Information)
    End Sub
    Public Shared Sub Write(ByVal message As String, ByVal et As System.Diagnostics.EventLogEntryType)
        Dim filename As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData, et.ToString & "Log.txt")
        Using tw As New Diagnostics.TextWriterTraceListener(filename)
            tw.Write(message)
            tw.Flush()
            tw.Close()
        End Using
    End Sub
    Public Shared Sub Write(ByVal message As String, ByVal et As System.Diagnostics.EventLogEntryType, ByVal filename As String)
        Using tw As New Diagnostics.TextWriterTraceListener(filename)
            tw.Write(message)
            tw.Flush()
            tw.Close()
        End Using
    End Sub

    Public Shared Sub WriteLine(ByVal message As String)
        WriteLine(message, System.Diagnostics.EventLogEntryType.Information)
    End Sub
    Public Shared Sub WriteLine(ByVal message As String, ByVal et As System.Diagnostics.EventLogEntryType)
        Dim filename As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData, et.ToString & "Log.txt")
        Using tw As New Diagnostics.TextWriterTraceListener(filename)
            tw.WriteLine(message)
            tw.Flush()
            tw.Close()
        End Using
    End Sub
    Public Shared Sub WriteLine(ByVal message As String, ByVal et As System.Diagnostics.EventLogEntryType, ByVal filename As String)
        Using tw As New Diagnostics.TextWriterTraceListener(filename)
            tw.WriteLine(message)
            tw.Flush()
            tw.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the same path that the two-argument Write and WriteLine overloads build, so callers
    ''' can find the file those overloads write to.
    ''' </summary>
    Public Shared Function GetLogFilename(ByVal et As System.Diagnostics.EventLogEntryType) As String
        Return Path.Combine(My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData, et.ToString & "Log.txt")
    End Function
End Class
