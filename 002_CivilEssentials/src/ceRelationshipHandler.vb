' Re-evaluates or clears relationships stored in dictionaries read by name. Update_All rebuilds
' and updates one ceRelationShip for each entry under "ceUpdate", and Delete_All removes all three
' dictionaries these relationships use.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Public Class ceRelationshipHandler

    Public Sub New()
    End Sub

    Public Sub Update_All()
        Dim AL As Collection = Read_ArrayList_From_Dictionary("ceUpdate")
        For i = 1 To AL.Count
            Dim o = AL(i)
            If TypeOf o Is ResultBuffer Then
                Dim th As ResultBuffer = o
                ' The first value of each ResultBuffer is the relationship key; entries of any
                ' other type are skipped.
                Dim strKey As String = th.AsArray()(0).Value
                Dim Myrelation As New ceRelationShip(strKey)
                Myrelation.UpdateTarget()
            End If
        Next

    End Sub

    Public Sub Delete_All()
        Delete_A_Dictionary("ceUpdate")
        Delete_A_Dictionary("ceReference")
        Delete_A_Dictionary("ceRelationship")
    End Sub

End Class
