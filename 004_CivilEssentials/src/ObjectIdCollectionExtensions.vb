' Copies an ObjectIdCollection into a new generic List in enumeration order, so callers can use
' List and LINQ methods on the ids.
#Region "Imports"
Imports System.Reflection
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
#End Region 'Imports
Module ObjectIdCollectionExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToList(objIdColl As ObjectIdCollection) As List(Of ObjectId)
        Dim retList As New List(Of ObjectId)
        For Each objId As ObjectId In objIdColl
            retList.Add(objId)
        Next
        Return retList
    End Function
End Module
