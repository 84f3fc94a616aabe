' Edits a relationship definition stored as XML text in the "ceRelationship" dictionary under a
' key, and so far only the SLOPEANDDELTA method has fields to edit. LoadRelationship must run
' first: it records the key, parses the stored XML, takes its first node as the definition and
' reads METHOD. Update later uses that method to choose the save routine. Slope is shown as a
' percentage but stored as a fraction. With Option Compare Text the method name checks ignore
' case.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Xml

Public Class frmRelationshipEdit

    Private _ceRelationship_Method As String
    Private xmlDoc As XmlDocument
    ''' <summary>
    ''' First node of the parsed document; both the read and save routines look up SLOPE and DELTA
    ''' beneath it.
    ''' </summary>
    Private xmlDefinition As XmlNode
    Private _RelationShipKey As String

    Public Sub LoadRelationship(RelationshipKey As String)
        _RelationShipKey = RelationshipKey

        'Here we are reading each relationship from the relationship repository
        Dim xRB As ResultBuffer = Util.Read_From_Dictionary("ceRelationship", RelationshipKey)

        ' With no stored entry the method is cleared, so Update writes nothing.
        If xRB Is Nothing Then
            _ceRelationship_Method = Nothing
            Exit Sub
        End If

        Dim xval As String = xRB.AsArray()(0).Value
        xRB.Dispose()
        xmlDoc = New XmlDocument
        xmlDoc.LoadXml(xval)
        xmlDefinition = xmlDoc.FirstChild

        Dim Node As XmlNode = xmlDefinition.SelectSingleNode("METHOD")
        _ceRelationship_Method = Node.InnerText

        ' Any failure while reading the method's fields, such as a missing node or text CDbl
        ' cannot convert, is rethrown as an ArgumentException.
        Try
            If _ceRelationship_Method = "SLOPEANDDELTA" Then
                Call ReadSlopeAndData(xmlDoc, RelationshipKey)
            ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
            ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
            ElseIf _ceRelationship_Method = "SLOPELABEL" Then
            ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
            End If
        Catch
            Throw New ArgumentException("Invalid XML Definition")
        End Try

    End Sub

    Public Sub Update()
        If _ceRelationship_Method = "SLOPEANDDELTA" Then
            Call SaveSlopeAndDelta()
        ElseIf _ceRelationship_Method = "STATIONOFFSETSLOPEDELTA" Then
        ElseIf _ceRelationship_Method = "SURFACEELEVATION" Then
        ElseIf _ceRelationship_Method = "SLOPELABEL" Then
        ElseIf _ceRelationship_Method = "FEATURELINE_LABELING" Then
        End If
    End Sub

    Public Sub ReadSlopeAndData(MyXMLDoc As XmlDocument, strRelationshipKey As String)
        Dim xNode As XmlNode = xmlDefinition.SelectSingleNode("SLOPE")
        Dim xNode1 As XmlNode = xmlDefinition.SelectSingleNode("DELTA")

        ' Stored as a fraction, so a stored 0.02 shows as 2.
        Dim Slope As Double = CDbl(xNode.InnerText) * 100
        Dim Delta As Double = CDbl(xNode1.InnerText)

        txtSlope.Text = Slope
        txtDelta.Text = Delta
    End Sub

    Public Sub SaveSlopeAndDelta()
        Dim xNode As XmlNode = xmlDefinition.SelectSingleNode("SLOPE")
        Dim xNode1 As XmlNode = xmlDefinition.SelectSingleNode("DELTA")

        ' Reverses the read scaling, so typing 2.5 saves 0.025. Only the definition node's XML is
        ' written, and it replaces the stored string.
        xNode.InnerText = CDbl(txtSlope.Text) / 100
        xNode1.InnerText = CDbl(txtDelta.Text)
        'Save the data to the database all at once
        Call Util.Write_To_Dictionary("ceRelationship", _RelationShipKey, "string", xmlDefinition.OuterXml)

    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' Slope or delta text that is not a number keeps the dialog open, as saving could not
        ' convert it.
        If _ceRelationship_Method = "SLOPEANDDELTA" AndAlso Not (IsNumeric(txtSlope.Text) AndAlso IsNumeric(txtDelta.Text)) Then Exit Sub
        Update()
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Hides without calling Update, so nothing is written back.
        Me.Hide()
    End Sub
End Class
