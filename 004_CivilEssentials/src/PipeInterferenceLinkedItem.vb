' Represents a link between a parent object, a child object and a label object for an
' interference. Two items are compared by their ids and link type only.
Imports Autodesk.Aec.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil

Public Class PipeInterferenceLinkedItem
    Inherits LinkedItem

    Public Property LabelObjectId As ObjectId

    Public Overrides Function Equals(ByVal obj As Object) As Boolean 'has to be override to be an equal
        If obj Is Nothing Then
            Return False
        End If

        Dim pipeIntLinkedItem As PipeInterferenceLinkedItem = TryCast(obj, PipeInterferenceLinkedItem)
        If pipeIntLinkedItem Is Nothing Then
            Return False
        End If
        ' Parent and child may be swapped: A-B and B-A with the same label and type count as
        ' equal, while a differing label or type does not.
        If pipeIntLinkedItem.ParentObjId = Me.ParentObjId And pipeIntLinkedItem.ChildObjId = Me.ChildObjId And pipeIntLinkedItem.LabelObjectId = Me.LabelObjectId And pipeIntLinkedItem.Type = Me.Type Then
            Return True
        ElseIf pipeIntLinkedItem.ParentObjId = Me.ChildObjId And pipeIntLinkedItem.ChildObjId = Me.ParentObjId And pipeIntLinkedItem.LabelObjectId = Me.LabelObjectId And pipeIntLinkedItem.Type = Me.Type Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return MyBase.GetHashCode()
    End Function
End Class
