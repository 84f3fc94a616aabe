' Loads a relationship's XML definition from the "ceRelationship" dictionary entry, shows its
' slope and delta in text boxes, and writes edited values back. LoadRelationship must run first,
' since it sets the key, the parsed document and the method that Update and the Ok button rely on.
' Only SLOPEANDDELTA has read and save logic; for the other methods, Ok changes nothing.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Exception = System.Exception

Public Class frmRelationshipEdit

    Private _ceRelationship_Method As String
    Private xmlDoc As Xml.XmlDocument
    ''' <summary>
    ''' Root element of the loaded definition. Saving edits its children in place, so any other
    ''' children are written back unchanged.
    ''' </summary>
    Private xmlDefinition As Xml.XmlNode
    Private _RelationShipKey As String

    Public Sub LoadRelationship(ByVal RelationshipKey As String)
        Dim rb As ResultBuffer
        _RelationShipKey = RelationshipKey
        rb = Util.Read_From_Dictionary("ceRelationship", RelationshipKey)
        ' With no stored entry the method is cleared, so Ok writes nothing.
        If rb Is Nothing Then
            _ceRelationship_Method = Nothing
            Exit Sub
        End If
        Dim data() As TypedValue = rb.AsArray()
        rb.Dispose()
        ' The first typed value of the stored entry holds the whole XML definition as a string.
        Dim strXTD As String = data(0).Value
        xmlDoc = New Xml.XmlDocument
        xmlDoc.LoadXml(strXTD)
        xmlDefinition = xmlDoc.FirstChild
        Dim nodeMethod As Xml.XmlNode = xmlDefinition.SelectSingleNode("METHOD")
        _ceRelationship_Method = nodeMethod.InnerText
        Try
            Select Case _ceRelationship_Method
                Case Is = "SLOPEANDDELTA"
                    ReadSlopeAndData(xmlDoc, RelationshipKey)
                Case Is = "STATIONOFFSETSLOPEDELTA"
                Case Is = "SURFACEELEVATION"
                Case Is = "SLOPELABEL"
                Case Is = "FEATURELINE_LABELING"
            End Select
        Catch ex As Exception
            ' Any failure while reading values comes out as this ArgumentException, replacing the
            ' original exception.
            Throw New ArgumentException("Invalid XML Definition")
        End Try
    End Sub

    Public Sub Update()
        Select Case _ceRelationship_Method
            Case Is = "SLOPEANDDELTA"
                SaveSlopeAndDelta()
            Case Is = "STATIONOFFSETSLOPEDELTA"
            Case Is = "SURFACEELEVATION"
            Case Is = "SLOPELABEL"
            Case Is = "FEATURELINE_LABELING"
        End Select

    End Sub

    Public Sub ReadSlopeAndData(ByVal MyXMLDoc As Xml.XmlDocument, ByVal strRelationshipKey As String)
        Dim nodeSlope As Xml.XmlNode = xmlDefinition.SelectSingleNode("SLOPE")
        Dim nodeDelta As Xml.XmlNode = xmlDefinition.SelectSingleNode("DELTA")

        ' The stored slope is a fraction shown as a percent, so 0.02 appears as 2.
        Dim dblSlope As Double = CDbl(nodeSlope.InnerText) * 100
        Dim dblDelta As Double = CDbl(nodeDelta.InnerText)
        txtSlope.Text = dblSlope
        txtDelta.Text = dblDelta
    End Sub

    Public Sub SaveSlopeAndDelta()
        Dim nodeSlope As Xml.XmlNode = xmlDefinition.SelectSingleNode("SLOPE")
        Dim nodeDelta As Xml.XmlNode = xmlDefinition.SelectSingleNode("DELTA")

        ' This reverses the load scaling, so typing 2 stores 0.02.
        nodeSlope.InnerText = CDbl(txtSlope.Text) / 100
        nodeDelta.InnerText = CDbl(txtDelta.Text)
        ' The entry under the same key is overwritten with the root node's full XML.
        Util.Write_To_Dictionary("ceRelationship", _RelationShipKey, "string", xmlDefinition.OuterXml)
    End Sub
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' Slope or delta text that is not a number keeps the dialog open, as saving could not
        ' convert it.
        If _ceRelationship_Method = "SLOPEANDDELTA" AndAlso Not (IsNumeric(txtSlope.Text) AndAlso IsNumeric(txtDelta.Text)) Then Exit Sub
        Update()
        ' Hiding keeps the form instance and its loaded state for later use.
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Cancel skips Update, so neither the XML nor the dictionary entry is changed.
        Me.Hide()
    End Sub
End Class
