Imports System.Xml

Namespace PJK
    Public Class XmlData
        ''' <summary>
        ''' The node's text, "" for Nothing.
        ''' </summary>
        Public Function GetValueXml(node As XmlNode) As String
            If node Is Nothing Then Return ""
            Return node.InnerText
        End Function
    End Class
End Namespace
