' Returns an XmlReader over the UTF-8 bytes of an XML string, or Nothing when the string is null
' or empty.
Imports System.Xml
Imports System.IO

Public Class XmlUtility
    'returns XmlReader
    Public Shared Function GetXmlReader(ByVal xmlDocument As String) As XmlReader
        If Not String.IsNullOrEmpty(xmlDocument) Then

            Dim xmlms As MemoryStream = New MemoryStream(System.Text.UTF8Encoding.UTF8.GetBytes(xmlDocument))
            Return System.Xml.XmlReader.Create(xmlms)
        Else
            Return Nothing
        End If
    End Function

End Class
