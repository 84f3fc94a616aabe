' Labels the vertical gap where two pipes cross in a profile view, and can rebuild such labels
' later. MakeLabelPipeCrossing asks for a profile view and two pipes. UpdateLabelPipeCrossing asks
' for a view and one pipe, then replays the links stored for that pipe. Both pass the pipes to
' Create_Pipe_Crossing_Label, which finds the plan crossing, computes each pipe's elevation there
' and draws the MText. It then records, for each pipe, the text and the other pipe, so an update
' can find them again.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Acad = Autodesk.AutoCAD.Interop.Common

Public Class LabelPipeCrossing
    ''' <summary>
    ''' Dictionary key for the label links; creating and updating must use the same key.
    ''' </summary>
    Const xdLabelPipeCrossing As String = "LDS_LABEL_PIPE_CROSSING"

    Public Sub New()
    End Sub

    Public Sub MakeLabelPipeCrossing()
        Dim myCeProfileView As New ceProfileView
        ' Each pick is nested, so cancelling at any prompt ends the command with nothing drawn.
        If myCeProfileView.Pick_From_Drawing Then
            Dim myCePipe1 As New cePipe
            If myCePipe1.Pick_From_Profile("Pick a Pipe, <ENTER> to exit") Then
                Dim myCePipe2 As New cePipe
                If myCePipe2.Pick_From_Profile("Pick another Pipe to check crossing, <ENTER> to exit") Then
                    Create_Pipe_Crossing_Label(myCePipe1, myCePipe2, myCeProfileView)
                End If
            End If
        End If
    End Sub


    Public Sub UpdateLabelPipeCrossing()
        Dim myCeProfileView As New ceProfileView
        If myCeProfileView.Pick_From_Drawing Then
            Dim myCePipe1 As New cePipe
            If myCePipe1.Pick_From_Profile("Pick a Pipe, <ENTER> to exit") Then
                ' Each buffer read here was written by Create_Pipe_Crossing_Label: element 0 is
                ' the label text's handle and element 1 is the crossing pipe's handle.
                Dim DirectLink As Collection = Util.Read_ArrayList_From_Dictionary(xdLabelPipeCrossing, myCePipe1.MyProfilePipe.Handle)

                For Each myResultbuffer As ResultBuffer In DirectLink

                    If Not myResultbuffer Is Nothing Then
                        Dim myTypedValue() As TypedValue = myResultbuffer.AsArray()
                        If myTypedValue.Length > 0 Then
                            Dim myHandleToTextArray As String = myTypedValue(0).Value.ToString
                            Dim myHandleToOtherPipeArray As String = myTypedValue(1).Value.ToString

                            'delete label 
                            Try
                                ' The old label is deleted before a new one is drawn, so updates
                                ' do not stack text. A handle that no longer resolves or is not
                                ' MText is skipped without a message.
                                Dim myTextAcad As Object = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(myHandleToTextArray)
                                If TypeOf myTextAcad Is Acad.AcadMText Then
                                    Dim myAcadText As Acad.AcadMText = myTextAcad
                                    myAcadText.Delete()
                                End If

                            Catch ex As Exception
                            End Try
                            Try

                                ' The crossing is recomputed from the pipes' current geometry, so
                                ' the label follows moved or resized pipes. A failure on one link
                                ' is logged and the loop goes on.
                                Dim myCePipe2 As New cePipe(myHandleToOtherPipeArray)
                                Create_Pipe_Crossing_Label(myCePipe1, myCePipe2, myCeProfileView)

                            Catch ex As Exception
                                DebugProc.ddebug(1, "LabelPipeCrossing.UpdateLabelPipeCrossing Error", ex)
                            End Try
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    Public Sub Create_Pipe_Crossing_Label(ByVal myCePipe1 As cePipe, ByVal myCePipe2 As cePipe, ByVal myCeProfileView As ceProfileView)
        DebugProc.ddebug(1, String.Format("<LabelPipeCrossing.Create_Pipe_Crossing_Label"))

        Dim mystartpoint1 As Autodesk.AECC.Interop.Land.IAeccPoint3d = myCePipe1.MyPipe.StartPoint
        Dim myEndpoint1 As Autodesk.AECC.Interop.Land.IAeccPoint3d = myCePipe1.MyPipe.EndPoint
        Dim mystartpoint2 As Autodesk.AECC.Interop.Land.IAeccPoint3d = myCePipe2.MyPipe.StartPoint
        Dim myEndpoint2 As Autodesk.AECC.Interop.Land.IAeccPoint3d = myCePipe2.MyPipe.EndPoint


        DebugProc.ddebug(1, String.Format("LabelPipeCrossing.Create_Pipe_Crossing_Label 1"))

        ' Pipes are flattened to Z = 0 so the intersection is a plan crossing. These temporary
        ' lines are never added to the drawing and are disposed in the Finally block.
        Dim mylineA As New Line(New Point3d(mystartpoint1.X, mystartpoint1.Y, 0), New Point3d(myEndpoint1.X, myEndpoint1.Y, 0))
        Dim mylineB As New Line(New Point3d(mystartpoint2.X, mystartpoint2.Y, 0), New Point3d(myEndpoint2.X, myEndpoint2.Y, 0))
        Try

        Dim myIntersectionPoints As New Point3dCollection()
        ' OnBothOperands keeps only points inside both segments, so pipes that would meet only if
        ' extended get no label.
        mylineA.IntersectWith(mylineB, Intersect.OnBothOperands, myIntersectionPoints, 0L, 0L)

        If myIntersectionPoints.Count > 0 Then
            ' Elevation at the crossing is interpolated from the end point. With start Z 10, end Z
            ' 8 and plan length 100, the slope is 0.02, and a crossing 25 from the end gives 8 +
            ' 0.02 * 25 = 8.5.
            Dim mySlopeA As Double = (mystartpoint1.Z - myEndpoint1.Z) / CEUtil.Distance2D(mystartpoint1, myEndpoint1)
            Dim mySlopeB As Double = (mystartpoint2.Z - myEndpoint2.Z) / CEUtil.Distance2D(mystartpoint2, myEndpoint2)
            Dim myHeightA As Double = myEndpoint1.Z + mySlopeA * CEUtil.Distance2D(myEndpoint1, New Point3d(myIntersectionPoints.Item(0).X, myIntersectionPoints.Item(0).Y, 0))
            Dim myHeightB As Double = myEndpoint2.Z + mySlopeB * CEUtil.Distance2D(myEndpoint2, New Point3d(myIntersectionPoints.Item(0).X, myIntersectionPoints.Item(0).Y, 0))
            ' The upper pipe is lowered and the lower one raised by half their heights, so the
            ' label shows the gap between them rather than centre to centre. For example, A at 8.5
            ' with height 0.6 becomes 8.2 and B at 7.0 with height 0.4 becomes 7.2, giving 1.00.
            If myHeightA > myHeightB Then
                myHeightA -= myCePipe1.MyPipe.OuterHeight / 2  ' Outer is not really outer. It's measured outside to Inside
                myHeightB += myCePipe2.MyPipe.OuterHeight / 2
            Else
                myHeightA += myCePipe1.MyPipe.OuterHeight / 2
                myHeightB -= myCePipe2.MyPipe.OuterHeight / 2
            End If
            DebugProc.ddebug(1, String.Format("LabelPipeCrossing.Create_Pipe_Crossing_Label 2"))

            ' The text sits midway between the adjusted elevations (7.7 in that example), at the
            ' crossing's station on the view's alignment. The offset is not used.
            Dim myHeight = (myHeightA + myHeightB) * 0.5
            Dim myStation As Double
            Dim myOffset As Double
            myCeProfileView.COMAlignment.StationOffset(myIntersectionPoints.Item(0).X, myIntersectionPoints.Item(0).Y, myStation, myOffset)
            Dim myTextId As ObjectId = CEUtil.Draw_MText(myCeProfileView.Calculate_Point(myStation, myHeight), String.Format("Difference is {0:0.00}", Math.Abs(myHeightA - myHeightB)))
            DebugProc.ddebug(1, String.Format("LabelPipeCrossing.Create_Pipe_Crossing_Label 3"))

            ' The link is written under both pipes' handles, so an update started from either pipe
            ' finds the label and its partner.
            Util.Write_To_Dictionary(xdLabelPipeCrossing, myCePipe1.MyProfilePipe.Handle, New ResultBuffer(New TypedValue() {
                        New TypedValue(DxfCode.Handle, myTextId.Handle),
                        New TypedValue(DxfCode.Handle, myCePipe2.MyProfilePipe.Handle)
                                     }))
            Util.Write_To_Dictionary(xdLabelPipeCrossing, myCePipe2.MyProfilePipe.Handle, New ResultBuffer(New TypedValue() {
                        New TypedValue(DxfCode.Handle, myTextId.Handle),
                        New TypedValue(DxfCode.Handle, myCePipe1.MyProfilePipe.Handle)
                                     }))
        End If

        Finally
            mylineA.Dispose()
            mylineB.Dispose()
        End Try

        DebugProc.ddebug(1, String.Format(">LabelPipeCrossing.Create_Pipe_Crossing_Label"))
    End Sub


End Class
