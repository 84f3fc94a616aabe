' Copies the ids of an ObjectIdCollection into a new generic List in enumeration order, so list
' and LINQ operations apply.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module ObjectIdCollectionExtensions

    <System.Runtime.CompilerServices.Extension>
    Public Function ToList(objIdColl As ObjectIdCollection) As List(Of ObjectId)
        Dim outputList As New List(Of ObjectId)
        For Each id As ObjectId In objIdColl
            outputList.Add(id)
        Next
        Return outputList
    End Function
End Module
