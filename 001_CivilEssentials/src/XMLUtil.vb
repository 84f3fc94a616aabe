''' <summary>
''' Adds a child element named NodeName, with NodeValue as its text, under parent in doc.
''' </summary>
Public Class XMLUtil


    Public Shared Sub Add_Settings_Node(ByVal NodeName As String, ByVal NodeValue As String, parent As Xml.XmlNode, ByRef doc As Xml.XmlDocument)

        Dim node As Xml.XmlElement
        node = doc.CreateElement(NodeName)
        parent.AppendChild(node)
        node.InnerText = NodeValue
    End Sub
End Class
