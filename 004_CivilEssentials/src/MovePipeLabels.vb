' Aligns structure profile labels in a profile view by shifting each label vertically until the
' top of its bounding box sits on the bottom edge of the view's bounding box. The user picks one
' label, then the profile view. Every entity on that label's layer that crosses the view's box is
' moved through its COM object inside one transaction. Each label gets two moves: a one-unit drop,
' then a correction measured from its new bounding box.
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry



Public Class MovePipeLabels

    ''' <summary>
    ''' Asks for one label pick and moves the labels on its layer in the picked profile view.
    ''' Returns False when the pick is cancelled or the crossing selection returns an error.
    ''' </summary>
    Public Function Pick_From_Profile(ThePrompt As String) As Boolean

        ' Every path through the body either returns or sets Finished after the commit, so the
        ' body runs once.
        Dim Finished As Boolean = False
        Do While Finished = False
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim Entitydataresults As PromptEntityResult = GetEntityHelper.GetEntity(New PromptEntityOptions(ThePrompt), ed, "AeccDBStructureProfileLabel")

            If Entitydataresults.Status <> PromptStatus.OK Then
                Finished = True
                Return False
            End If
            Dim data = Entitydataresults.ObjectId
            Dim PickPoint As New Point2d(Entitydataresults.PickedPoint.X, Entitydataresults.PickedPoint.Y)
            ' The picked label is reached through its COM object so that its layer can be read for
            ' the selection filter.
            Dim structpipelabel As AeccStructureProfileLabel = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(data.OldIdPtr.ToInt64)
            Dim ProfileViewObject As AeccProfileView = ceProfileView.Get_ProfileView_From_Point(PickPoint, True, "Please Pick the Profile View that the Label is in")
            Dim ProfileViewMinPointObject As Object = Nothing
            Dim ProfileViewMaxPointObject As Object = Nothing
            ' The COM bounding box corners come back as Object and are turned into Point3d; the
            ' view's minimum Y is kept as the line the label tops are moved to.
            ProfileViewObject.GetBoundingBox(ProfileViewMinPointObject, ProfileViewMaxPointObject)
            Dim ProfileViewMinPoint As New Point3d(ProfileViewMinPointObject)
            Dim ProfileViewMaxPoint As New Point3d(ProfileViewMaxPointObject)
            Dim OrigSTopYbyPoint3d As Double = ProfileViewMinPoint.Y

            Dim tvs(0) As TypedValue
            ' The filter checks only the layer, so every entity on that layer inside the crossing
            ' window is handled as a label.
            tvs(0) = New TypedValue(DxfCode.LayerName, structpipelabel.Layer)
            Dim filter As New SelectionFilter(tvs)
            'Get entities from a crossing that have the same layer.
            Dim PipeLabelVector() As Double = New Double(2) {}
            Dim ReferenceVector() As Double = New Double(2) {}
            Dim TargetVector() As Double = New Double(2) {}
            Dim MoveVector() As Double = New Double(2) {}
            ReferenceVector(0) = 0
            ReferenceVector(1) = 0
            ReferenceVector(2) = 0
            PipeLabelVector(0) = 0
            PipeLabelVector(1) = -1   'Only Searching Downward for the Structure Profile Label
            PipeLabelVector(2) = 0
            TargetVector(0) = 0
            TargetVector(1) = 0
            TargetVector(2) = 0

            Dim psr As PromptSelectionResult = ed.SelectCrossingWindow(ProfileViewMinPoint, ProfileViewMaxPoint, filter)

            psr = ed.SelectCrossingWindow(ProfileViewMinPoint, ProfileViewMaxPoint, filter)
            If psr.Status = PromptStatus.Error Then
                Finished = True
                Return False
            End If
            Dim ids As ObjectId() = psr.Value.GetObjectIds()
            Dim tm As TransactionManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager
            Using myT As Transaction = tm.StartTransaction()

                For Each entid As ObjectId In ids
                    Dim ent As Entity = DirectCast(tm.GetObject(entid, OpenMode.ForRead, True), Entity)
                    ' An Autodesk runtime failure on one entity is reported, any first move is
                    ' undone, and the loop moves on to the next.
                    Dim FirstMoveDone As Boolean = False
                    Try
                        structpipelabel = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(ent.ObjectId.OldIdPtr.ToInt64)
                        structpipelabel.Move(ReferenceVector, PipeLabelVector)  'move the label in the vertical direction till bottom of label ~ 0
                        FirstMoveDone = True
                        ' The box is read after the drop, so the correction includes it: with the
                        ' view bottom at Y 1000 and a label top at 1050, the top is 1049 after the
                        ' drop, MoveVector Y is 1000 - 1049 = -49, and the top ends at 1000.
                        structpipelabel.GetBoundingBox(ProfileViewMinPointObject, ProfileViewMaxPointObject)
                        ProfileViewMinPoint = New Point3d(ProfileViewMinPointObject)
                        ProfileViewMaxPoint = New Point3d(ProfileViewMaxPointObject)
                        MoveVector(0) = 0
                        MoveVector(1) = OrigSTopYbyPoint3d - ProfileViewMaxPoint.Y

                        MoveVector(2) = 0
                        ' A COM Move shifts by the difference between its two points, so moving
                        ' from the origin to MoveVector applies MoveVector as the displacement.
                        structpipelabel.Move(TargetVector, MoveVector)
                        ed.WriteMessage(vbLf + "You selected: " + ent.GetType().FullName + " " + structpipelabel.Layer + " " + CObj(structpipelabel).LabelStyleName)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ' Swapping the two points gives a +1 Y shift; only
                        ' Autodesk.AutoCAD.Runtime.Exception is caught, so other exception types
                        ' leave the method before Commit.
                        If FirstMoveDone Then structpipelabel.Move(PipeLabelVector, ReferenceVector)
                        ed.WriteMessage(vbLf + "Could not move label: " + ex.Message)
                    End Try
                Next
                ' Commit runs once, after every selected id has been tried.
                myT.Commit()
                Finished = True


            End Using

        Loop
        Return True
    End Function

End Class
