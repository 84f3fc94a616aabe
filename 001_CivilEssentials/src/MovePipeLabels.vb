' Moves structure profile labels that share a picked label's layer so their tops sit at the bottom
' edge of a chosen profile view. Pick_From_Profile asks for a structure profile label and finds
' its profile view from the pick point. It then selects every entity on the label's layer that
' crosses that view's bounding box. Each selected label is nudged down one unit, measured, then
' moved by the gap between the view's lowest Y and the label's top. An AutoCAD error on one label
' undoes its first nudge, and the loop moves on to the rest.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports AeccPipe = Autodesk.AECC.Interop.Pipe
Imports AeccLand = Autodesk.AECC.Interop.Land
Imports Civil = Autodesk.Civil

Public Class MovePipeLabels
    Public Function Pick_From_Profile(ByVal ThePrompt As String) As Boolean
        Dim arrayPoints(2) As Double
        Dim commandPoints(2) As Double
        Dim arrayPoints2(2) As Double
        Dim commandPoints2(2) As Double

        Dim running As Boolean = False

        Dim topBoundaries As Double

        ' The loop ends with True once a selection has been processed. It returns False on a
        ' non-OK pick or an Error status from the crossing selection.
        While Not running

            Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

            Dim res As PromptEntityResult = GetEntityHelper.GetEntity(New PromptEntityOptions(ThePrompt), ed, "AeccDBStructureProfileLabel")
            If res.Status = PromptStatus.OK Then
                Dim objectToMove As ObjectId = res.ObjectId
                Dim pickedPoint2d As Point2d = New Point2d(res.PickedPoint.X, res.PickedPoint.Y)
                Dim oProfileLabel = CType(
                    ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectToMove.OldIdPtr), AeccPipe.AeccStructureProfileLabel)

                Dim oProfileView = ceProfileView.Get_ProfileView_From_Point(pickedPoint2d, True, "Please Pick the Profile View that the Label is in")

                Dim bbLow1, bbHigh1 As Object
                oProfileView.GetBoundingBox(bbLow1, bbHigh1)
                Dim bbLowProfileView As Point3d = New Point3d(bbLow1)
                Dim bbHighProfileView As Point3d = New Point3d(bbHigh1)
                ' The lowest Y of the view's bounding box is the target for each label's top edge.
                topBoundaries = bbLowProfileView.Y

                Dim curPipeLayer As Object = oProfileLabel.Layer
                Dim filList(0) As TypedValue
                ' DXF group code 8 filters by layer name, so only entities on the picked label's
                ' layer are selected.
                filList(0) = New TypedValue(8, curPipeLayer)
                Dim filter As SelectionFilter = New SelectionFilter(filList)


                arrayPoints(0) = 0.0
                arrayPoints(1) = 0.0
                arrayPoints(2) = 0.0
                commandPoints(0) = 0.0
                ' The first move displaces from the origin to (0, -1, 0), a downward shift of one
                ' unit.
                commandPoints(1) = -1.0
                commandPoints(2) = 0.0


                arrayPoints2(0) = 0.0
                arrayPoints2(1) = 0.0
                arrayPoints2(2) = 0.0

                Dim PickPromptResult As PromptSelectionResult = ed.SelectCrossingWindow(bbLowProfileView, bbHighProfileView, filter)

                'add some code just in case there are no labels in the profile to move
                PickPromptResult = ed.SelectCrossingWindow(bbLowProfileView, bbHighProfileView, filter)
                If PickPromptResult.Status = PromptStatus.Error Then
                    Return False
                End If

                Dim acSSObjs As SelectionSet = PickPromptResult.Value
                Dim objIds As ObjectId() = acSSObjs.GetObjectIds()
                Dim acTrans As Transaction
                Dim acTransMgr = Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager
                acTrans = acTransMgr.StartTransaction
                Try
                    For Each acObjId As ObjectId In objIds
                        ' Objects are opened for read, with erased objects included.
                        Dim acEnt As Entity = acTransMgr.GetObject(acObjId, OpenMode.ForRead, True)
                        Dim firstMoveDone As Boolean = False
                        Try
                            oProfileLabel = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(acEnt.ObjectId.OldIdPtr), AeccPipe.AeccStructureProfileLabel)

                            oProfileLabel.Move(arrayPoints, commandPoints)
                            firstMoveDone = True
                            ' bbLowProfileView and bbHighProfileView are reused here for the
                            ' label's own box, while topBoundaries keeps the view's bottom.
                            oProfileLabel.GetBoundingBox(bbLow1, bbHigh1)

                            bbLowProfileView = New Point3d(bbLow1)
                            bbHighProfileView = New Point3d(bbHigh1)

                            commandPoints2(0) = 0.0
                            'move the label so its top sits at the stored profile view boundary
                            commandPoints2(1) = topBoundaries - bbHighProfileView.Y
                            commandPoints2(2) = 0.0
                            ' Example: a view bottom at Y 100 and a label top at 130 after the
                            ' first nudge give a move of -30, leaving the top at 100.
                            oProfileLabel.Move(arrayPoints2, commandPoints2)
                            ed.WriteMessage((vbLf & "You selected: " & acEnt.GetType().FullName & " " & oProfileLabel.Layer & " ") + CObj(oProfileLabel).LabelStyleName)
                        Catch es As Autodesk.AutoCAD.Runtime.Exception
                            ' Only the first nudge is undone, by moving from (0, -1, 0) back to
                            ' the origin, because the second move is the last step that can fail
                            ' before the message.
                            If firstMoveDone Then oProfileLabel.Move(commandPoints, arrayPoints)
                            ed.WriteMessage(vbLf & "Could not move label: " & es.Message)
                        End Try

                    Next
                    acTrans.Commit()
                    ' Setting running after the commit makes the While exit and the function
                    ' return True.
                    running = True
                Finally
                    acTrans.Dispose()
                End Try

            Else
                Return False
            End If
            If Not running Then
                ' A processed pick sets running, so this message prints only when none was made.
                Util.Print_To_Command_Line(vbLf & "Invalid response: Requires a pipe in the profile.")
            End If

        End While

        Return True

    End Function
End Class
