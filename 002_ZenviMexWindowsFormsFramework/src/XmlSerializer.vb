Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' Reads and writes whole files using System.Xml.Serialization.XmlSerializer.
''' </summary>
Public Class XmlSerializer
    Public Shared Function Deserialize(ByVal filename As String, ByVal t As Type) As Object
        Dim serializer As New System.Xml.Serialization.XmlSerializer(t)
        Dim ts As TextReader = New StreamReader(filename)
        Dim returnobj As Object = serializer.Deserialize(ts)
        ts.Close()
        ts.Dispose()
        ts = Nothing
        Return returnobj
    End Function
    Public Shared Function Serialize(ByVal filename As String, ByVal t As Type, ByVal obj As object) As Boolean
        ' The serializer is built from obj's runtime type, so obj must not be Nothing.
        Dim serializer As New System.Xml.Serialization.XmlSerializer(obj.GetType)
        ' A StreamWriter opened from a path overwrites any existing file and writes UTF-8.
        Dim ts As TextWriter = New StreamWriter(filename)
        serializer.Serialize(ts, obj)
        ts.Close()
        ts.Dispose()
        ts = Nothing
    End Function
End Class
