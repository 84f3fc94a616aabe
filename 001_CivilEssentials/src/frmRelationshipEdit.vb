' A dialog edits one relationship record stored as XML text under a key in the "ceRelationship"
' dictionary. LoadRelationship parses that text and keeps the document and its first child in
' fields. For the SLOPEANDDELTA method it fills the slope and delta boxes; the other methods load
' but show nothing. OK checks the text, then Update writes the edited values into the same node
' and saves it under the stored key, so LoadRelationship must run first.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Public Class frmRelationshipEdit
    Dim _ceRelationship_Method As String
    Dim xmlDoc As Xml.XmlDocument
    Dim xmlDefinition As Xml.XmlNode
    Dim _RelationShipKey As String

    Public Sub LoadRelationship(RelationshipKey As String)
        _RelationShipKey = RelationshipKey
        Using MyResultBuffer As ResultBuffer = Util.Read_From_Dictionary("ceRelationship", RelationshipKey)
        If Not MyResultBuffer = Nothing Then
            ' The XML text is the value of the buffer's first entry.
            Dim MyXMLDefinition As String = MyResultBuffer.AsArray()(0).Value


            xmlDoc = New Xml.XmlDocument
            xmlDoc.LoadXml(MyXMLDefinition)
            xmlDefinition = xmlDoc.FirstChild
            Dim MethodNode = xmlDefinition.SelectSingleNode("METHOD")
            _ceRelationship_Method = MethodNode.InnerText
            Try
                If _ceRelationship_Method = "SLOPEANDDELTA" Then
                    ReadSlopeAndData(xmlDoc, RelationshipKey)
                ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
                ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
                ElseIf _ceRelationship_Method = "SLOPELABEL" Then
                ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
                End If
            Catch
                ' Any failure while reading values, such as a missing node or text that is not a
                ' number, surfaces as this one ArgumentException.
                Throw New ArgumentException("Invalid XML Definition")
            End Try
        Else
            ' With no stored record the method stays unset, so Update does nothing and the OK
            ' check does not apply.
            _ceRelationship_Method = Nothing
        End If
        End Using


    End Sub

    Public Sub Update()
        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            SaveSlopeAndDelta()
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
        End If
    End Sub

    Public Sub ReadSlopeAndData(MyXMLDoc As System.Xml.XmlDocument, strRelationshipKey As String)
        Dim SlopeNode = xmlDefinition.SelectSingleNode("SLOPE")
        Dim DeltaNode = xmlDefinition.SelectSingleNode("DELTA")
        ' Slope is stored as a fraction and shown as a percent, so 0.02 is displayed as 2.
        Dim ValOfSlope As Double = (SlopeNode.InnerText * 100)
        Dim ValOfDelta As Double = (DeltaNode.InnerText)
        txtSlope.Text = ValOfSlope
        txtDelta.Text = ValOfDelta
    End Sub
    Public Sub SaveSlopeAndDelta()
        Dim SlopeNode = xmlDefinition.SelectSingleNode("SLOPE")
        Dim DeltaNode = xmlDefinition.SelectSingleNode("DELTA")

        ' The percent goes back to a fraction, mirroring the read: 2 is stored as 0.02.
        SlopeNode.InnerText = (CDbl(txtSlope.Text) / 100)
        DeltaNode.InnerText = (CDbl(txtDelta.Text))
        ' Only the definition node's markup is written, replacing the record under the key
        ' captured at load.
        Call Util.Write_To_Dictionary("ceRelationship", _RelationShipKey, "string", xmlDefinition.OuterXml)
    End Sub


    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' Slope or delta text that is not a number keeps the dialog open, as saving could not
        ' convert it.
        If _ceRelationship_Method = "SLOPEANDDELTA" AndAlso Not (IsNumeric(txtSlope.Text) AndAlso IsNumeric(txtDelta.Text)) Then Exit Sub
        Update()
        ' Hiding rather than closing keeps the form instance and its loaded state.
        Me.Hide()

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

End Class
