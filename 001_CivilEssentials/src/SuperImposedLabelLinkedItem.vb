' Represents a link between a parent and a child object that also carries a label's ObjectId, a
' label type and a number. Equals treats two items as the same link whether or not parent and
' child are swapped, as long as the label, number, label type and inherited Type all match.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class SuperImposedLabelLinkedItem
    Inherits LinkedItem

    Public Property LabelObjectId As ObjectId
    Public Property LabelType As SuperImposedLabelType
    Public Property Number As Integer

    Public Enum SuperImposedLabelType
        GradeBreak
        BVC
        VC14
        MVC
        VC34
        EVC
    End Enum

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False

        Dim pItem As SuperImposedLabelLinkedItem = TryCast(obj, SuperImposedLabelLinkedItem)
        If pItem Is Nothing Then Return False

        'Check the case if things haven't been reversed
        If pItem.ParentObjId = Me.ParentObjId And pItem.ChildObjId = Me.ChildObjId And
           pItem.LabelObjectId = Me.LabelObjectId And pItem.Number = Me.Number And
           pItem.LabelType = Me.LabelType And pItem.Type = Me.Type Then

            Return True
        End If

        'Check the reversed case
        If pItem.ParentObjId = Me.ChildObjId And pItem.ChildObjId = Me.ParentObjId And
           pItem.LabelObjectId = Me.LabelObjectId And pItem.Number = Me.Number And
           pItem.LabelType = Me.LabelType And pItem.Type = Me.Type Then

            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return MyBase.GetHashCode()
    End Function
End Class
