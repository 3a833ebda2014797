' Reads and writes objects as XML files with the framework's XmlSerializer. The file is closed in
' a Finally block even when serialization throws, so the exception reaches the caller with the
' file already released.
Imports System.IO
Imports System.Xml.Serialization

Public Class XmlSerializer
    Public Shared Function Deserialize(ByVal filename As String, ByVal t As Type) As Object
        Dim serializer As New System.Xml.Serialization.XmlSerializer(t)
        Dim ts As TextReader = New StreamReader(filename)
        Dim returnobj As Object
        Try
            returnobj = serializer.Deserialize(ts)
        Finally
            ts.Close()
            ts.Dispose()
            ts = Nothing
        End Try
        Return returnobj
    End Function
    Public Shared Function Serialize(ByVal filename As String, ByVal t As Type, ByVal obj As object) As Boolean
        Dim serializer As New System.Xml.Serialization.XmlSerializer(obj.GetType)
        ' StreamWriter replaces any existing file, and the serializer is built from the object's
        ' own type.
        Dim ts As TextWriter = New StreamWriter(filename)
        Try
            serializer.Serialize(ts, obj)
        Finally
            ts.Close()
            ts.Dispose()
            ts = Nothing
        End Try
        ' A failed write throws, so reaching here means the file was written.
        Return True
    End Function
End Class
