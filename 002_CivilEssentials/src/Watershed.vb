' Keeps a watershed's subareas in a private list, with a parallel list of their names used to
' refuse duplicate names. Lookups go by name: subareas are matched directly, and flowpaths by
' searching each subarea's own flowpaths. The surface and polyline are held by ObjectId, with the
' surface name stored beside its id.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Settings

Public Class Watershed
    Inherits WatershedObject

    Public Sub New()
        ' Every list is created here, so the add and lookup methods can use them without null
        ' checks.
        WatershedObjType = WatershedObject.WatershedObjectType.Watershed
        Subareas = New List(Of SubArea)
        Attributes = New List(Of WatershedAttribute)
        SubareaNames = New List(Of String)
        Name = "Watershed"
    End Sub
    Public Property Engineer As String
    Public Property Consultant As String
    Public Property DataDate As Date
    Public Property Project As String

    Public Property SurfObjId As ObjectId
    Public Property SurfaceName As String
    Public Property PolylineObjId As ObjectId

    Private Property Subareas As List(Of SubArea)
    Private Property SubareaNames As List(Of String)

    Public Function GetSubareaByName(nameToFind As String) As SubArea
        ' Only the first match is returned; with no match a new empty SubArea is returned, never
        ' Nothing.
        Dim returnSubareas As List(Of SubArea) = (From s As SubArea In Subareas Where s.Name = nameToFind Select s).ToList
        If returnSubareas Is Nothing OrElse returnSubareas.Count = 0 Then
            Return New SubArea
        Else
            Return returnSubareas(0)
        End If
    End Function

    Public Function GetFlowPathByName(flowPathName As String) As Flowpath
        ' Subareas are searched in the order they were added, so the first flowpath with that name
        ' wins; with no match the result is Nothing.
        For Each subarea As SubArea In Subareas
            For Each fl As Flowpath In subarea.Flowpaths
                If fl.Name = flowPathName Then
                    Return fl
                End If
            Next
        Next
        Return Nothing
    End Function

    Public Function GetSubAreas() As List(Of SubArea)
        ' The internal list itself is returned, so items added through it skip the name check in
        ' AddSubArea.
        Return Subareas
    End Function

    Public Function AddSubArea(ByRef subAreaToAdd As SubArea) As Boolean
        ' Adding "A" gives True and records the name; adding another "A" gives False and changes
        ' nothing.
        If Subareas.Count = 0 Or Not SubareaNames.Contains(subAreaToAdd.Name) Then
            Subareas.Add(subAreaToAdd)
            SubareaNames.Add(subAreaToAdd.Name)
            Return True
        End If
        Return False
    End Function
    Public Sub AddSubAreaByPolyline(ByRef polyObjId As ObjectId)
    End Sub

    Public Sub ZoomTo()
    End Sub
End Class
