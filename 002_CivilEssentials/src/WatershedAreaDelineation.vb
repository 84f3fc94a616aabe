' Runs the watershed command: RunCommand collects the active Civil document's surfaces and shows a
' modal dialog with them and an empty watershed list. GetSurfaceFromUser lets the user pick a
' surface in the drawing or type the Pick keyword to choose one in a dialog, then stores its id
' and name on the watershed. GetWatersheds reads the "Watersheds" entry from the dictionary named
' by cmdName and loads its first value as XML.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices
Imports System.Xml.Serialization
Imports System.Xml
Imports AcAp = Autodesk.AutoCAD.ApplicationServices.Application
Imports AcCoreAp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class WatershedAreaDelineation
    ''' <summary>
    ''' Names the stored dictionary that GetWatersheds reads; it starts empty.
    ''' </summary>
    Public Shared Property cmdName As String = ""
    Public Shared Function RunCommand() As String
        Dim currentWaterShd As New Watershed
        Dim cDoc = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim surfaceList As List(Of AcadListItem) = cDoc.GetSurfacesList
        Dim wsList As New List(Of Watershed)
        Dim frmWaterShedDelineation As New frmWatershed(surfaceList, wsList)
        AcAp.ShowModalDialog(frmWaterShedDelineation)
        Return "OK"
    End Function

    Public Shared Sub GetSurfaceFromUser(currentWaterShd As Watershed)
        Dim ed As Editor = AcCoreAp.DocumentManager.MdiActiveDocument.Editor
        Dim polyOptions As New PromptEntityOptions(Environment.NewLine & "Select Surface: ")
        polyOptions.Keywords.Add("Pick")
        ' The surface's runtime class name is passed so that only Civil surfaces are accepted; the
        ' Pick keyword ends the prompt with Keyword status.
        Dim polyResult As PromptEntityResult = GetEntityHelper.GetEntity(polyOptions, ed, RXObject.GetClass(GetType(Autodesk.Civil.DatabaseServices.Surface)).Name)

        ' Keyword opens the dialog, OK takes the picked entity, and any other status returns
        ' without changing the watershed.
        If polyResult.Status = PromptStatus.Keyword Then
            Dim frmSurfSelect As New frmSurf
            AcAp.ShowModalDialog(frmSurfSelect)
            ' If the dialog is cancelled, SurfObjId keeps its earlier value, so the name step
            ' below still runs for any surface set before.
            If frmSurfSelect.DialogResult = DialogResult.OK Then
                currentWaterShd.SurfObjId = frmSurfSelect.SurfObjId
            End If
        ElseIf polyResult.Status = PromptStatus.OK Then
            currentWaterShd.SurfObjId = polyResult.ObjectId
        Else
            Return
        End If
        If currentWaterShd.SurfObjId <> ObjectId.Null Then
            ' ObjectId.GetObject works through the database's top transaction, so one must be open
            ' when this runs.
            Dim tSurf As Autodesk.Civil.DatabaseServices.Surface = TryCast(currentWaterShd.SurfObjId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
            currentWaterShd.SurfaceName = tSurf.Name
        End If
    End Sub
    Public Shared Function GetPolylineFromUser(prompt As String) As ObjectId
        Dim ed = AcCoreAp.DocumentManager.MdiActiveDocument.Editor
        Return ed.GetPolyline(prompt)
    End Function
    Public Shared Function GetWatersheds() As List(Of Watershed)
        Dim serializer As New XmlSerializer(GetType(List(Of Watershed)))
        Dim jsonBuf = Util.Read_From_Dictionary(cmdName, "Watersheds")

        If jsonBuf IsNot Nothing Then
            Dim wsList As New List(Of Watershed)
            ' Only the first value of the stored entry is read; it holds XML text.
            Dim json As String = jsonBuf.AsArray()(0).Value

            Dim xml As New XmlDocument
            ' LoadXml throws an XmlException on malformed text, and nothing here catches it.
            xml.LoadXml(json)
            For Each xn As XmlNode In xml

            Next
            Return wsList
        End If
        Return New List(Of Watershed)
    End Function

    Public Shared Sub WriteWatersheds()
        Dim serializer As New XmlSerializer(GetType(Watershed))
    End Sub

End Class
