' Links a pipe invert label to its MText and profile view, and builds the label text from the
' pipes that meet at a manhole. ProcessPipeInformation turns one pipe into a PipeInvertLabel from
' the pipe end nearest the manhole, that end's station on an alignment and the wording in
' InvertLabelInfo. ProcessLabelInfoAndUpdate orders such labels by station and writes them into
' the MText, one per line. Equals and ShouldRemoveWatch both judge the item by the same object
' ids.
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil

Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.UI


Public Class InvertLabelLinkedItem
    Inherits LinkedItem

    <XmlIgnore>
    Public Property InvertLabelInfo As InvertLabelInformation
    Public Property MtextObjId As ObjectId
    Public Property ProfViewObjId As ObjectId

    Private Function ProcessLabelInfoAndUpdate(shouldReverse As Boolean, pipeInvLabels As List(Of PipeInvertLabel)) As List(Of PipeInvertLabel)
        ' GetObject with ForWrite needs an open transaction, and the MText is changed in place
        ' through it.
        Dim labelMtext As MText = TryCast(MtextObjId.GetObject(OpenMode.ForWrite), MText)
        pipeInvLabels = (From p In pipeInvLabels
                         Order By p.StationAtManhole).ToList
        If shouldReverse Then pipeInvLabels.Reverse()

        Dim labelsStrings As List(Of String) = (From p In pipeInvLabels
                                                Select p.LabelString).ToList()
        Dim jointLabels As String = String.Join(Environment.NewLine, labelsStrings)
        labelMtext.Contents = jointLabels

        Return pipeInvLabels
    End Function

    Private Function ProcessPipeInformation(ByRef pipeObjId As ObjectId, ByRef mhObj As [Structure], ByRef align As Alignment) As PipeInvertLabel
        Dim pipeInvLabel As New PipeInvertLabel
        Dim pipeObj As Pipe = TryCast(pipeObjId.GetObject(OpenMode.ForRead), Pipe)
        pipeInvLabel.Radius = pipeObj.InnerDiameterOrWidth / 2

        Dim pipeStartPoint As Point3d = pipeObj.StartPoint
        Dim jProfileStart = New Point3d(pipeStartPoint.X, pipeStartPoint.Y, pipeStartPoint.Z - pipeInvLabel.Radius)
        Dim pipeEndPoint As Point3d = pipeObj.EndPoint
        Dim jProfileEnd = New Point3d(pipeEndPoint.X, pipeEndPoint.Y, pipeEndPoint.Z - pipeInvLabel.Radius)
        Dim invertPoint As Point3d
        ' The end whose plan position is closer to the manhole is the one labelled, and the angle
        ' runs from that end toward the other end, away from the manhole.
        If jProfileEnd.ToPoint2d.GetDistanceTo(mhObj.Location.ToPoint2d) < jProfileStart.ToPoint2d.GetDistanceTo(mhObj.Location.ToPoint2d) Then
            pipeInvLabel.Angle = jProfileEnd.ToPoint2d.GetVectorTo(jProfileStart.ToPoint2d).Angle
            invertPoint = PolarPoint(jProfileEnd, pipeInvLabel.Angle, 1)
            pipeInvLabel.Invert = jProfileEnd.Z
        Else
            pipeInvLabel.Angle = jProfileStart.ToPoint2d.GetVectorTo(jProfileEnd.ToPoint2d).Angle
            invertPoint = PolarPoint(jProfileStart, pipeInvLabel.Angle, 1)
            pipeInvLabel.Invert = jProfileStart.Z
        End If

        Dim sta As Double = 0.0
        ' Without an alignment StationAtManhole stays 0, so all such labels tie when sorted by
        ' station.
        If Not (align Is Nothing) Then
            'predict where the nearest pt is, use the pipe invert elevation. 
            align.StationOffset(invertPoint.X, invertPoint.Y, pipeInvLabel.StationAtManhole, sta)
        End If

        pipeInvLabel.FillLabelString(Me.InvertLabelInfo)

        Return pipeInvLabel
    End Function
    Public Overrides Function Equals(ByVal obj As Object) As Boolean 'has to be override to be an equal
        If obj Is Nothing Then
            Return False
        End If

        Dim invertLabelLinkedItem As InvertLabelLinkedItem = TryCast(obj, InvertLabelLinkedItem)
        If invertLabelLinkedItem Is Nothing Then
            Return False
        End If
        If invertLabelLinkedItem.ParentObjId = Me.ParentObjId And invertLabelLinkedItem.ChildObjId = Me.ChildObjId And invertLabelLinkedItem.Type = Me.Type And invertLabelLinkedItem.MtextObjId = Me.MtextObjId And invertLabelLinkedItem.ProfViewObjId = Me.ProfViewObjId Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return MyBase.GetHashCode()
    End Function

    Public Function ShouldRemoveWatch() As Boolean
        ' Every id is checked, and one erased object is enough to return True.
        Return (ParentObjId.IsErased Or ChildObjId.IsErased Or MtextObjId.IsErased Or ProfViewObjId.IsErased)
    End Function

End Class
