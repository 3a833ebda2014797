' Escapes and unescapes XML text by passing it through one shared element, so "a<b & c" comes back
' as "a&lt;b &amp; c"; null and empty strings are returned unchanged.
Imports System
Imports System.Xml

Public Class XmlEscaper
    Private Shared doc As New XmlDocument()
    Private Shared temp As XmlElement = doc.CreateElement("temp")

    Public Shared Function Escape(ByVal xmlString As String) As String
        If String.IsNullOrEmpty(xmlString) Then
            Return xmlString
        End If
        temp.InnerText = xmlString
        Return temp.InnerXml
    End Function

    Public Shared Function Unescape(ByVal escapedString As String) As String
        If String.IsNullOrEmpty(escapedString) Then
            Return escapedString
        End If
        temp.InnerXml = escapedString
        Return temp.InnerText
    End Function
End Class
