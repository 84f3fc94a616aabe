' Walks the entries stored under the "ceUpdate" dictionary and refreshes the target of each
' relationship whose first ResultBuffer value is its handle. Delete_All removes the "ceUpdate",
' "ceReference" and "ceRelationship" dictionaries together.
Imports Autodesk.AutoCAD.DatabaseServices
Public Class ceRelationshipHandler
    Public Sub Update_All()
        Dim wk As Collection = Util.Read_ArrayList_From_Dictionary("ceUpdate")
        ' The Collection is 1-based, so the loop runs from 1 to Count, and entries that are not
        ' ResultBuffers are skipped.
        For i As Integer = 1 To wk.Count
            Dim item As Object = wk(i)
            If TypeOf (item) Is ResultBuffer Then
                Dim handle As String = CStr(DirectCast(item, ResultBuffer).AsArray()(0).Value)
                Dim rel As New ceRelationShip(handle)
                rel.UpdateTarget()
            End If
        Next
    End Sub
    Public Sub Delete_All()
        Util.Delete_A_Dictionary("ceUpdate")
        Util.Delete_A_Dictionary("ceReference")
        Util.Delete_A_Dictionary("ceRelationship")
    End Sub
End Class
