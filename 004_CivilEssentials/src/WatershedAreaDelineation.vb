' Handles the watershed command's interaction with the Civil user. RunCommand collects the
' drawing's surfaces and shows the watershed dialog modally. Shared helpers let that workflow pick
' a surface or a polyline in the editor. GetSurfaceFromUser takes either a picked surface entity
' or, through the Pick keyword, a choice from the surface form, then stores the surface id and
' name on the given watershed. GetWatersheds reads saved XML from a dictionary entry keyed by
' cmdName, so cmdName must be set before that call.
Imports System.Xml
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Public Class WatershedAreaDelineation

    ''' <summary>
    ''' Dictionary key that GetWatersheds reads under; it stays empty until a caller assigns it.
    ''' </summary>
    Public Shared Property cmdName As String = ""

    ''' <summary>
    ''' Returns "OK" whatever the dialog's outcome.
    ''' </summary>
    Public Shared Function RunCommand() As String
        Dim waterShd As New Watershed
        Dim respompt As String
        Dim surfaceList As List(Of AcadListItem) = CivilDocumentExtensions.GetSurfacesList(Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument)
        Dim watersheds As New List(Of Watershed)
        respompt = "OK"
        Dim wform As New frmWatershed(surfaceList, watersheds)

        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(wform)

        Return respompt
    End Function

    Public Shared Sub GetSurfaceFromUser(currentWaterShd As Watershed)
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim opt As New PromptEntityOptions(Environment.NewLine & "Select Surface: ")
        opt.Keywords.Add("Pick")
        ' Passing the surface class name limits selection to Civil surfaces, and typing Pick
        ' returns a Keyword status instead of an entity.
        Dim res As PromptEntityResult = GetEntityHelper.GetEntity(opt, ed, RXObject.GetClass(GetType(Autodesk.Civil.DatabaseServices.Surface)).Name)
        If res.Status = PromptStatus.Keyword Then
            Dim surfaceFrm As New frmSurf
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(surfaceFrm)
            If surfaceFrm.DialogResult = DialogResult.OK Then
                currentWaterShd.SurfObjId = surfaceFrm.SurfObjId
            End If
        ElseIf res.Status = PromptStatus.OK Then
            currentWaterShd.SurfObjId = res.ObjectId
        Else
            Exit Sub
        End If
        ' The id can still be Null here when the form was not confirmed and no surface was set
        ' before, so the name lookup only runs for a real id.
        If currentWaterShd.SurfObjId <> ObjectId.Null Then
            Dim tinsurf As Autodesk.Civil.DatabaseServices.Surface = TryCast(currentWaterShd.SurfObjId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
            currentWaterShd.SurfaceName = tinsurf.Name
        End If
    End Sub

    Public Shared Function GetPolylineFromUser(prompt As String) As ObjectId
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Return EditorExtensions.GetPolyline(ed, prompt)
    End Function

    Public Shared Function GetWatersheds() As List(Of Watershed)
        Dim serializer = New XmlSerializer(GetType(List(Of Watershed)))
        Dim resBuff As ResultBuffer = Util.Read_From_Dictionary(cmdName, "Watersheds")
        If resBuff IsNot Nothing Then

            Dim watersheds As New List(Of Watershed)
            Dim xmlString As String = CStr(resBuff.AsArray()(0).Value)
            Dim xDoc As New XmlDocument
            xDoc.LoadXml(xmlString)

            For Each n As XmlNode In xDoc
            Next

            GetWatersheds = watersheds
        Else
            GetWatersheds = New List(Of Watershed)
        End If
    End Function

    Public Shared Sub WriteWatersheds()
        Dim serializer = New XmlSerializer(GetType(Watershed))

    End Sub
End Class
