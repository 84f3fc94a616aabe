' Describes a typed link between two drawing objects in which equality ignores which object is the
' parent and which is the child.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class LinkedItem
    Public Enum LinkType
        PipeInterferenceLabel
        SuperimposedLabel
        InvertLabel
    End Enum
    Public Property Type As LinkType
    Public Property ParentObjId As ObjectId
    Public Property ChildObjId As ObjectId
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        Dim other = TryCast(obj, LinkedItem)
        If other Is Nothing Then Return False

        ' Two links are equal when their types match and their ids match in either order, so a
        ' link from A to B and a link from B to A count as the same link.
        If ((other.ParentObjId = ParentObjId And other.ChildObjId = ChildObjId And
             other.Type = Type)) Then
            Return True
        ElseIf ((other.ParentObjId = ChildObjId And other.ChildObjId = ParentObjId And
                 other.Type = Type)) Then
            Return True
        End If
        Return False
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Xor does not depend on operand order, so swapping parent and child gives the same hash,
        ' which keeps GetHashCode consistent with Equals.
        Return ParentObjId.GetHashCode() Xor ChildObjId.GetHashCode() Xor Type.GetHashCode()
    End Function
End Class
