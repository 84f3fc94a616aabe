' Top-level watershed record holding project details, the chosen surface and boundary polyline
' ids, and a private collection of sub-areas. Option Compare Text makes the = name comparisons in
' this file case-insensitive. Sub-areas enter only through AddSubArea, which keeps a parallel name
' list to refuse repeated names. Lookups then search the sub-areas, or their flowpaths, by name.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
Public Class Watershed
    Inherits WatershedObject

    Property Engineer As String
    Property Consultant As String
    Property DataDate As Date
    Property Project As String
    Property SurfObjId As ObjectId
    Property SurfaceName As String
    Property PolylineObjId As ObjectId
    Private Property Subareas As List(Of SubArea)
    Private Property SubareaNames As List(Of String)

    Sub New()
        WatershedObjType = WatershedObjectType.Watershed
        Subareas = New List(Of SubArea)
        Attributes = New List(Of WatershedAttribute)
        SubareaNames = New List(Of String)
        Name = "Watershed"
    End Sub

    Public Function GetSubareaByName(nameToFind As String) As SubArea
        Dim areas = (From s In Me.Subareas Where s.Name = nameToFind Select s).ToList
        ' A missing name yields a new, empty SubArea rather than Nothing.
        If areas Is Nothing OrElse areas.Count = 0 Then Return New SubArea
        Return areas(0)
    End Function

    Public Function GetFlowPathByName(flowPathName As String) As Flowpath
        For Each sub_area In Subareas
            For Each flowPath In sub_area.Flowpaths
                If flowPath.Name = flowPathName Then
                    Return flowPath
                End If
            Next
        Next
        Return Nothing
    End Function

    Public Function GetSubAreas() As List(Of SubArea)
        Return Subareas
    End Function

    Public Function AddSubArea(ByRef subAreaToAdd As SubArea) As Boolean
        ' Or evaluates both sides, and List.Contains compares names exactly, unlike the Text-mode
        ' = used by the lookups.
        If Subareas.Count = 0 Or Not SubareaNames.Contains(subAreaToAdd.Name) = True Then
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
