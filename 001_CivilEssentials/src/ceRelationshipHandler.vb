' Reruns stored relationships: every ResultBuffer entry listed under ceUpdate supplies a name,
' from which a ceRelationShip is built and told to update its target. Delete_All removes the
' ceUpdate, ceReference and ceRelationship dictionaries.
Imports Autodesk.AutoCAD.DatabaseServices
Imports CivilEssentials.Util

Public Class ceRelationshipHandler

    Sub Update_All()
        Dim UpdateList As Collection = Read_ArrayList_From_Dictionary("ceUpdate")
        Dim i As Integer
        Dim item As Object, name As String
        ' A Collection is indexed from 1, so the loop runs 1 To Count.
        For i = 1 To UpdateList.Count
            item = UpdateList(i)

            If TypeOf (item) Is ResultBuffer Then
                name = CStr(CType(item, ResultBuffer).AsArray(0).Value)
                Dim ceR = New ceRelationShip(name)
                ceR.UpdateTarget()
            End If

        Next

    End Sub
    Sub Delete_All()
        Util.Delete_A_Dictionary("ceUpdate")

        Util.Delete_A_Dictionary("ceReference")

        Util.Delete_A_Dictionary("ceRelationship")

    End Sub

End Class
