' Labels the crossing of two pipes in a profile view with the vertical clearance between them, and
' records each label so it can be redrawn later. MakeLabelPipeCrossing gets a profile view and two
' pipes from the user and passes them to Create_Pipe_Crossing_Label. That method intersects the
' pipes in plan, finds each pipe's elevation at the crossing, places an MText in the profile view
' and stores the label's handle against both pipes. UpdateLabelPipeCrossing reads those records
' back for a picked pipe, deletes each old label and recreates it against the partner pipe. It
' depends on the record layout written here: label handle first, partner pipe handle second.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common

Public Class LabelPipeCrossing
    ''' <summary>
    ''' Dictionary key used both when crossing records are written and when they are read back, so
    ''' the two must stay the same string.
    ''' </summary>
    Private Const xdLabelPipeCrossing As String = "LDS_LABEL_PIPE_CROSSING"
    ''' <summary>
    ''' The picks are nested, so no label is drawn unless the profile view and both pipes are all
    ''' picked; a declined pick ends the command quietly.
    ''' </summary>
    Public Sub MakeLabelPipeCrossing()
        Dim myCeProfileView As New ceProfileView
        If myCeProfileView.Pick_From_Drawing Then
            Dim myCePipe As New cePipe
            If myCePipe.Pick_From_Profile("Pick a Pipe, <ENTER> to exit") Then
                Dim myCePipe2 As New cePipe
                If myCePipe2.Pick_From_Profile("Pick another Pipe to check crossing, <ENTER> to exit") Then
                    Create_Pipe_Crossing_Label(myCePipe, myCePipe2, myCeProfileView)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Redraws every crossing label recorded for one picked pipe, so the labels follow pipes that
    ''' have been moved or resized since they were labelled.
    ''' </summary>
    Public Sub UpdateLabelPipeCrossing()
        Dim myCeProfileView As New ceProfileView
        If myCeProfileView.Pick_From_Drawing Then
            Dim myCePipe As New cePipe
            If myCePipe.Pick_From_Profile("Pick a Pipe, <ENTER> to exit") Then
                Dim coll As Collection
                ' Each entry is a ResultBuffer written by Create_Pipe_Crossing_Label for this
                ' pipe, one per crossing it was labelled with.
                coll = Util.Read_ArrayList_From_Dictionary(xdLabelPipeCrossing, myCePipe.MyProfilePipe.Handle)
                For Each rbPipeCross As ResultBuffer In coll
                    If rbPipeCross IsNot Nothing Then
                        Dim tvs() As TypedValue = rbPipeCross.AsArray
                        If tvs.Length > 0 Then
                            'Purge MText
                            Dim textH As String = tvs(0).Value.ToString
                            Dim pH As String = tvs(1).Value.ToString
                            'Delete Mtext
                            Try
                                ' The old label is found by its stored handle through COM; a
                                ' failure is swallowed so that one missing label does not stop the
                                ' others from being redrawn.
                                Dim entTMp = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(textH)
                                If TypeOf entTMp Is AcadMText Then
                                    CType(entTMp, AcadMText).Delete()
                                End If
                            Catch ex As Exception
                                'Do nothing - object was probably deleted by the user
                            End Try
                            'Recreate MText
                            Try
                                ' The partner pipe is rebuilt from its stored handle, and the
                                ' label is recomputed from the pipes' current geometry.
                                Dim myCePipe2 As New cePipe(pH)
                                Create_Pipe_Crossing_Label(myCePipe, myCePipe2, myCeProfileView)
                            Catch ex As Exception
                                DebugProc.ddebug(1, "LabelPipeCrossing.UpdateLabelPipeCrossing Error", ex)
                            End Try
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Finds where the two pipes cross in plan, computes the clear vertical gap there, draws that
    ''' gap as text in the profile view and records the label against both pipes.
    ''' </summary>
    Sub Create_Pipe_Crossing_Label(ByVal myCePipe1 As cePipe, ByVal myCePipe2 As cePipe, ByVal myCeProfileView As ceProfileView)
        DebugProc.ddebug(1, $"<LabelPipeCrossing.Create_Pipe_Crossing_Label")
        Dim pointS1 = myCePipe1.MyPipe.StartPoint
        Dim pointE1 = myCePipe1.MyPipe.EndPoint
        Dim pointS2 = myCePipe2.MyPipe.StartPoint
        Dim pointE2 = myCePipe2.MyPipe.EndPoint
        DebugProc.ddebug(1, $"LabelPipeCrossing.Create_Pipe_Crossing_Label 1")
        ' Both pipes are flattened to Z = 0, so the intersection below finds their crossing in
        ' plan whatever their elevations are.
        Dim line1 As New Line(New Point3d(pointS1.X, pointS1.Y, 0), New Point3d(pointE1.X, pointE1.Y, 0))
        Dim line2 As New Line(New Point3d(pointS2.X, pointS2.Y, 0), New Point3d(pointE2.X, pointE2.Y, 0))
        Try
        Dim point3d As New Point3dCollection
        ' OnBothOperands only accepts a point inside both segments, so pipes that would meet only
        ' if extended give an empty collection and nothing is drawn.
        line1.IntersectWith(line2, Intersect.OnBothOperands, point3d, 0L, 0L)
        If point3d.Count > 0 Then
            ' Slope is the drop from start to end per unit of plan length. The elevation at the
            ' crossing is the end Z plus slope times the plan distance from the end. Example:
            ' start Z 100, end Z 98, plan length 50 gives slope 0.04; a crossing 20 from the end
            ' gives 98 + 0.8 = 98.8.
            Dim slope1 = (pointS1.Z - pointE1.Z) / CEUtil.Distance2D(pointS1, pointE1)
            Dim slope2 = (pointS2.Z - pointE2.Z) / CEUtil.Distance2D(pointS2, pointE2)
            Dim elev1 = pointE1.Z + (slope1 * CEUtil.Distance2D(pointE1, New Point3d(point3d.Item(0).X, point3d.Item(0).Y, 0)))
            Dim elev2 = pointE2.Z + (slope2 * CEUtil.Distance2D(pointE2, New Point3d(point3d.Item(0).X, point3d.Item(0).Y, 0)))
            ' Centreline elevations are moved to the facing outer surfaces, the bottom of the
            ' upper pipe and the top of the lower one, so their difference is the clear gap.
            ' Example: 98.8 with height 1.0 becomes 98.3, and 96.0 with height 0.6 becomes 96.3,
            ' giving 2.00. Equal elevations take the Else branch.
            If elev1 > elev2 Then
                'Pipe 1 is above Pipe 2
                elev1 -= myCePipe1.MyPipe.OuterHeight / 2
                elev2 += myCePipe2.MyPipe.OuterHeight / 2
            Else
                'Pipe 2 is above Pipe 1
                elev1 += myCePipe1.MyPipe.OuterHeight / 2
                elev2 -= myCePipe2.MyPipe.OuterHeight / 2
            End If
            '==================================
            'Label Crossing
            DebugProc.ddebug(1, $"LabelPipeCrossing.Create_Pipe_Crossing_Label 2")
            ' The text is placed midway between the two facing surfaces.
            Dim elev = (elev1 + elev2) * 0.5      'Get Average Elevation
            Dim sta As Double
            Dim offset As Double
            ' The station comes from the profile view's alignment at the plan crossing point; the
            ' offset is not used.
            myCeProfileView.COMAlignment.StationOffset(point3d.Item(0).X, point3d.Item(0).Y, sta, offset)

            Dim objMText As ObjectId = CEUtil.Draw_MText(myCeProfileView.Calculate_Point(sta, elev), $"Difference is {Math.Abs(elev1 - elev2):0.00}")
            DebugProc.ddebug(1, $"LabelPipeCrossing.Create_Pipe_Crossing_Label 3")
            '==================================
            'Save to Dictionary
            Util.Write_To_Dictionary(xdLabelPipeCrossing, myCePipe1.MyProfilePipe.Handle, New ResultBuffer(New TypedValue() {
                                                                                                               New TypedValue(DxfCode.Handle, objMText.Handle),
                                                                                                               New TypedValue(DxfCode.Handle, myCePipe2.MyProfilePipe.Handle)}))
            ' The same record is mirrored under the other pipe, with the partner handle swapped,
            ' so an update started from either pipe finds this label.
            Util.Write_To_Dictionary(xdLabelPipeCrossing, myCePipe2.MyProfilePipe.Handle, New ResultBuffer(New TypedValue() {
                                                                                                                New TypedValue(DxfCode.Handle, objMText.Handle),
                                                                                                                New TypedValue(DxfCode.Handle, myCePipe1.MyProfilePipe.Handle)}))
        End If
        Finally
        ' The temporary lines are never added to the drawing. They are disposed in Finally so they
        ' are released even when the intersection or labelling throws.
        line1.Dispose()
        line2.Dispose()
        End Try
        DebugProc.ddebug(1, $">LabelPipeCrossing.Create_Pipe_Crossing_Label")
    End Sub

End Class
