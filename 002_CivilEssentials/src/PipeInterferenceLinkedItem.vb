' Extends the base link with a label object id. Two links count as equal when they share type and
' label and name the same two objects in either order.
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.DatabaseServices

Public Class PipeInterferenceLinkedItem
    Inherits LinkedItem
    Public Property LabelObjectId As ObjectId

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If

        Dim linkedItem As PipeInterferenceLinkedItem = TryCast(obj, PipeInterferenceLinkedItem)
        If linkedItem Is Nothing Then
            Return False
        End If

        ' Example: (parent A, child B, label L) equals (A, B, L) and (B, A, L), but not (A, B, M)
        ' or a link of another type.
        If linkedItem.ParentObjId = Me.ParentObjId _
            And linkedItem.ChildObjId = Me.ChildObjId _
            And linkedItem.LabelObjectId = Me.LabelObjectId _
            And linkedItem.Type = Me.Type Then

            Return True
        ElseIf linkedItem.ParentObjId = Me.ChildObjId _
            And linkedItem.ChildObjId = Me.ParentObjId _
            And linkedItem.LabelObjectId = Me.LabelObjectId _
            And linkedItem.Type = Me.Type Then

            Return True
        End If

        Return False
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return MyBase.GetHashCode()
    End Function
End Class
