' Labels the vertical clearance between two pipes whose plan projections cross, placing an MText
' note in a profile view at the crossing station. After the user picks a profile view and two
' pipes in it, the pipes' 2D lines are intersected. Each pipe's elevation is then interpolated at
' the crossing and shifted by half its outer height toward the other pipe, and the difference is
' written as the label. The label handle is recorded under both pipe handles, so
' UpdateLabelPipeCrossing can later delete and redraw the labels attached to one pipe.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AECC.Interop
Imports System.Math

Public Class LabelPipeCrossing

    ''' <summary>
    ''' Name of the dictionary entry that links each pipe to its crossing labels; reads and writes
    ''' must use the same string.
    ''' </summary>
    Const xdLabelPipeCrossing As String = "LDS_LABEL_PIPE_CROSSING"

    Public Sub MakeLabelPipeCrossing()

        Dim myProfileView As New ceProfileView
        ' Each pick returns False when the user cancels, which ends the command with nothing
        ' drawn.
        If myProfileView.Pick_From_Drawing() = False Then Return

        Dim mycePipe1 As New cePipe
        If mycePipe1.Pick_From_Profile("Pick a Pipe, <ENTER> to exit") = False Then Return

        Dim mycePipe2 As New cePipe
        If mycePipe2.Pick_From_Profile("Pick another Pipe to check crossing, <ENTER> to exit") = False Then Return

        Create_Pipe_Crossing_Label(mycePipe1, mycePipe2, myProfileView)


    End Sub

    Public Sub UpdateLabelPipeCrossing()

        Dim MyProfileView As New ceProfileView

        If MyProfileView.Pick_From_Drawing() = False Then Return

        Dim MyCePipe1 As New cePipe

        If MyCePipe1.Pick_From_Profile("Pick a Pipe, <ENTER> to exit") = False Then Return

        ' Each stored record holds the label MText handle first and the other pipe's handle
        ' second, as written by Create_Pipe_Crossing_Label.
        Dim alList As Collection = Util.Read_ArrayList_From_Dictionary(xdLabelPipeCrossing, MyCePipe1.MyProfilePipe.Handle)

        For Each obList As Object In alList
            Dim rbList As ResultBuffer = CType(obList, ResultBuffer)

            If rbList IsNot Nothing Then
                Dim trItem As TypedValue() = rbList.AsArray()

                If trItem.Length > 0 Then
                    Dim mtextHandle As String = trItem(0).Value.ToString
                    Dim pipeHandle As String = trItem(1).Value.ToString

                    ' Deletion errors are swallowed so that a label the user already erased does
                    ' not stop the crossing from being redrawn.
                    Try
                        Dim myEntity As Object = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(mtextHandle)

                        If TypeOf (myEntity) Is Autodesk.AutoCAD.Interop.Common.AcadMText Then
                            Dim MyMText As Autodesk.AutoCAD.Interop.Common.AcadMText = CType(myEntity, Autodesk.AutoCAD.Interop.Common.AcadMText)
                            MyMText.Delete()
                        End If

                    Catch ex As Exception

                    End Try

                    Try

                        ' Rebuilding the other pipe from its stored handle recomputes the
                        ' clearance from current geometry; any error here is logged and the loop
                        ' moves on to the next record.
                        Dim mycePipe2 As New cePipe(pipeHandle)
                        Create_Pipe_Crossing_Label(MyCePipe1, mycePipe2, MyProfileView)

                    Catch ex As Exception

                        ddebug(1, "LabelPipeCrossing.UpdateLabelPipeCrossing Error", ex)

                    End Try


                End If
            End If
        Next
    End Sub

    Public Sub Create_Pipe_Crossing_Label(myCePipe1 As cePipe, myCePipe2 As cePipe, myCeProfileView As ceProfileView)

        ddebug(1, String.Format("<LabelPipeCrossing.Create_Pipe_Crossing_Label"))

        Dim MyPoint1 As Land.IAeccPoint3d
        Dim MyPoint2 As Land.IAeccPoint3d

        MyPoint1 = myCePipe1.MyPipe.StartPoint
        MyPoint2 = myCePipe1.MyPipe.EndPoint

        Dim MyPnt1 As Land.IAeccPoint3d
        Dim MyPnt2 As Land.IAeccPoint3d

        MyPnt1 = myCePipe2.MyPipe.StartPoint
        MyPnt2 = myCePipe2.MyPipe.EndPoint

        ddebug(1, String.Format("LabelPipeCrossing.Create_Pipe_Crossing_Label 1"))
        ' Both pipes are flattened to Z = 0 so the intersection is found in plan, where pipes at
        ' different depths still meet.
        Dim MyLine As New Autodesk.AutoCAD.DatabaseServices.Line(New Point3d(MyPoint1.X, MyPoint1.Y, 0), New Point3d(MyPoint2.X, MyPoint2.Y, 0))
        Dim MyLine2 As New Autodesk.AutoCAD.DatabaseServices.Line(New Point3d(MyPnt1.X, MyPnt1.Y, 0), New Point3d(MyPnt2.X, MyPnt2.Y, 0))
        Try
        Dim Pnt3dColl As New Autodesk.AutoCAD.Geometry.Point3dCollection

        ' With ExtendNone only crossings within both pipe extents count; parallel or separated
        ' pipes leave the collection empty, and no label is made.
        MyLine.IntersectWith(MyLine2, Intersect.ExtendNone, Pnt3dColl, 0, 0)

        If Pnt3dColl.Count > 0 Then

            ' Slope is the drop per unit of plan length from start to end. The crossing elevation
            ' is the end Z plus slope times the plan distance back from the end: start Z 10, end Z
            ' 8 and plan length 20 give slope 0.1, so a crossing 5 from the end sits at 8 + 0.5 =
            ' 8.5.
            Dim Slope As Double = (MyPoint1.Z - MyPoint2.Z) / CEUtil.Distance2D(MyPoint1, MyPoint2)
            Dim Slope2 As Double = (MyPnt1.Z - MyPnt2.Z) / CEUtil.Distance2D(MyPnt1, MyPnt2)

            Dim Pipe1Elev As Double = MyPoint2.Z + Slope * CEUtil.Distance2D(MyPoint2, New Point3d(Pnt3dColl(0).X, Pnt3dColl(0).Y, 0))
            Dim Pipe2Elev As Double = MyPnt2.Z + Slope2 * CEUtil.Distance2D(MyPnt2, New Point3d(Pnt3dColl(0).X, Pnt3dColl(0).Y, 0))

            'Consider Outer Height

            If Pipe1Elev > Pipe2Elev Then
                ' The higher pipe drops by half its outer height and the lower one rises by half,
                ' turning centreline elevations into the facing outside surfaces. For example, 8.5
                ' and 6.0 with heights 0.6 and 0.4 become 8.2 and 6.2, a clearance of 2.00.
                Pipe1Elev = Pipe1Elev - myCePipe1.MyPipe.OuterHeight / 2
                Pipe2Elev = Pipe2Elev + myCePipe2.MyPipe.OuterHeight / 2
            Else
                Pipe1Elev = Pipe1Elev + myCePipe1.MyPipe.OuterHeight / 2
                Pipe2Elev = Pipe2Elev - myCePipe2.MyPipe.OuterHeight / 2
            End If

            ddebug(1, String.Format("LabelPipeCrossing.Create_Pipe_Crossing_Label 2"))
            ' The label sits midway between the two surfaces, at 7.2 in the example above.
            Dim ProfViewElev = (Pipe1Elev + Pipe2Elev) * 0.5
            Dim MyStation As Double
            Dim myOffset As Double

            ' The profile view's alignment converts the plan crossing point to a station; the
            ' offset is not used.
            myCeProfileView.COMAlignment.StationOffset(Pnt3dColl(0).X, Pnt3dColl(0).Y, MyStation, myOffset)

            Dim myMTextPoint As Point3d = myCeProfileView.Calculate_Point(MyStation, ProfViewElev)

            ' Abs reports the gap as a positive number with two decimals, whichever pipe was
            ' picked first.
            Dim myMTextId As ObjectId = CEUtil.Draw_MText(myMTextPoint, String.Format("Difference is {0:0.00}", Abs(Pipe1Elev - Pipe2Elev)))

            ddebug(1, String.Format("LabelPipeCrossing.Create_Pipe_Crossing_Label 3"))
            ' The record is stored under both pipes, each pointing at the same MText and at the
            ' other pipe, so an update started from either pipe finds the label.
            Util.Write_To_Dictionary(xdLabelPipeCrossing, myCePipe1.MyProfilePipe.Handle, New ResultBuffer(New TypedValue() {New TypedValue(DxfCode.Handle, myMTextId.Handle),
                                                                                                                             New TypedValue(DxfCode.Handle, myCePipe2.MyProfilePipe.Handle)}))
            Util.Write_To_Dictionary(xdLabelPipeCrossing, myCePipe2.MyProfilePipe.Handle, New ResultBuffer(New TypedValue() {New TypedValue(DxfCode.Handle, myMTextId.Handle),
                                                                                                                             New TypedValue(DxfCode.Handle, myCePipe1.MyProfilePipe.Handle)}))
        End If

        Finally
        ' The temporary Line objects are never added to the database, so they are disposed here
        ' whether or not a crossing was found.
        MyLine.Dispose()
        MyLine2.Dispose()
        End Try

        ddebug(1, String.Format(">LabelPipeCrossing.Create_Pipe_Crossing_Label"))

    End Sub

End Class
