' Helper for writing simple XML settings: it appends one named element holding text under a given
' parent node.
Imports System.Security
Imports System.Security.Permissions
Imports System.Xml

Public Class XMLUtil


#Region "SimpleXMLIO"
    Public Shared Sub Add_Settings_Node(ByVal NodeName As String, ByVal NodeValue As String,
                                         ByVal parent As XmlNode, ByRef doc As Xml.XmlDocument)


        ' The element is created by doc, so parent must belong to that same document.
        Dim node As XmlElement = doc.CreateElement(NodeName)
        parent.AppendChild(node)
        node.InnerText = NodeValue
    End Sub
#End Region

End Class
