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
    ''' <summary>
    ''' Two links are equal when their types match and they join the same pair of ids in either
    ''' order, so a link with parent and child swapped still counts as a duplicate.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        Dim test = TryCast(obj, LinkedItem)
        If test Is Nothing Then Return False

        If ((test.ParentObjId = ParentObjId And test.ChildObjId = ChildObjId And
             test.Type = Type)) Then
            Return True
        ElseIf ((test.ParentObjId = ChildObjId And test.ChildObjId = ParentObjId And
                 test.Type = Type)) Then
            Return True
        End If
        Return False
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return ParentObjId.GetHashCode() Xor ChildObjId.GetHashCode() Xor Type.GetHashCode()
    End Function
End Class
