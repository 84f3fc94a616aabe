' Draws a drop-pipe outline as one polyline in a profile view for each structure and pipe pair the
' user picks. After the first pick on ceP succeeds, it loops asking for a structure and then a
' pipe, checks that they are connected, and shows the settings dialog only for the first pair. For
' each pair it takes the pipe end on the structure as upstream and turns both ends into alignment
' stations. It then finds the drop depth from the chosen option and builds six points scaled by
' the view's vertical exaggeration. The loop ends when either pick returns False, while a
' cancelled dialog or an unconnected pair ends the whole command.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AECC.Interop

Public Class DropPipe

    Sub MakeDropPipe()
        Dim ceP As New ceProfileView
        Dim ceS As New ceStructure
        Dim ceDP As New cePipe
        Dim dropOffset As Double
        Dim dropSize As Double
        Dim opt As Integer
        Dim depth As Double
        Dim elevation As Double
        ' Serves only to show the dialog once, so size, offset, option, depth and elevation from
        ' the first pair are reused for every later pair.
        Dim flowSideUpstream As Boolean = False

        If ceP.Pick_From_Drawing = True Then
            ' AndAlso skips the pipe prompt once the structure pick ends the loop.
            While ceS.Pick_From_Profile("Pick a Structure (manhole), <ENTER> to exit") = True _
                AndAlso ceDP.Pick_From_Profile("Pick a Pipe, <ENTER> to exit") = True
                ' The pair counts as connected if either end structure is the picked one.
                If ceDP.MyPipe.StartStructure.ObjectID <> ceS.MyStructure.ObjectID _
                    And ceDP.MyPipe.EndStructure.ObjectID <> ceS.MyStructure.ObjectID Then
                    MessageBoxError("Pipe and structure must be connected.")
                    Exit Sub

                End If
                If flowSideUpstream = False Then

                    Dim frm As New frmDropPipe
                    ' The drop size defaults to the pipe's inner diameter, and offset and depth
                    ' default to 1.
                    frm.txtDropSize.Text = ceDP.MyPipe.InnerDiameterOrWidth
                    frm.txtDropOffset.Text = "1"
                    frm.txtDepth.Text = "1"
                    If ShowModalDialog(frm) = System.Windows.Forms.DialogResult.Cancel Then
                        frm.Dispose()
                        Exit Sub
                    End If
                    ' opt picks how depth is found: 1 from the lowest connected pipe, 2 from the
                    ' entered elevation, otherwise the typed depth is kept.
                    dropSize = frm.dropSize
                    dropOffset = frm.dropOffset
                    opt = frm.opt
                    depth = frm.depth
                    elevation = frm.elevation
                    frm.Dispose()
                    flowSideUpstream = True
                End If


                Dim upstreamPoint As Autodesk.AECC.Interop.Land.IAeccPoint3d
                Dim downstreamPoint As Autodesk.AECC.Interop.Land.IAeccPoint3d
                ' The end lying on the picked structure is upstream, whatever the pipe's drawn
                ' direction.
                If ceDP.MyPipe.StartStructure.ObjectID = ceS.MyStructure.ObjectID Then
                    upstreamPoint = ceDP.MyPipe.StartPoint
                    downstreamPoint = ceDP.MyPipe.EndPoint
                Else
                    upstreamPoint = ceDP.MyPipe.EndPoint
                    downstreamPoint = ceDP.MyPipe.StartPoint
                End If

                Dim stationStart As Double
                Dim offsetStart As Double
                Dim stationEnd As Double
                Dim offsetEnd As Double
                ceP.COMAlignment.StationOffset(upstreamPoint.X, upstreamPoint.Y, stationStart, offsetStart)
                ceP.COMAlignment.StationOffset(downstreamPoint.X, downstreamPoint.Y, stationEnd, offsetEnd)
                ' flip is True when stations decrease going away from the structure; every
                ' horizontal offset below is then negated.
                Dim flip As Boolean = stationStart > stationEnd

                If opt = 1 Then

                    ' 99999 is a sentinel that the first connected pipe replaces. The picked pipe
                    ' is among the pipes scanned, and height keeps the inner size of the lowest
                    ' end at this structure.
                    Dim nose As Double = 99999
                    Dim height As Object = 0
                    For i As Integer = 0 To ceS.MyStructure.ConnectedPipesCount - 1
                        Dim thispipe As Autodesk.AECC.Interop.Pipe.AeccPipe
                        thispipe = ceS.MyStructure.Item(i)
                        Dim ht As Double
                        If thispipe.StartStructure.ObjectID = ceS.MyStructure.ObjectID Then
                            ht = thispipe.StartPoint.Z
                        Else
                            ht = thispipe.EndPoint.Z
                        End If
                        If ht < nose Then
                            nose = ht
                            height = thispipe.InnerDiameterOrWidth
                        End If
                    Next
                    ' Example: ends at this structure at Z 100 (size 1) and 97.5 (size 1.5), with
                    ' the picked pipe at 100 and size 1, give nose 97.5 and depth 99.5 - 98.25 =
                    ' 1.25.
                    depth = upstreamPoint.Z _
                        - ceDP.MyPipe.InnerDiameterOrWidth / 2 _
                        - (nose + height / 2)

                End If
                If opt = 2 Then

                    ' Example: upstream Z 100, size 1 and elevation 96 give depth 3.5.
                    depth = upstreamPoint.Z _
                        - ceDP.MyPipe.InnerDiameterOrWidth / 2 _
                        - elevation
                End If

                ' The slope is the change in Z per unit distance going away from the structure,
                ' whatever the station direction.
                Dim slope As Double = (downstreamPoint.Z - upstreamPoint.Z) / Math.Abs(stationEnd - stationStart)
                ' Change in Z over half the structure width, so dropPt lies at the structure wall.
                ' With width 4 and slope -0.02, rise is -0.04.
                Dim rise As Double = 0.5 * ceS.MyStructure.StructureDiameterOrWidth * slope

                ' Calculate_Point takes a station and an elevation, and the returned X and Y are
                ' then used as view coordinates.
                Dim dropPt As Point3d = ceP.Calculate_Point(stationStart _
                                + 0.5 * ceS.MyStructure.StructureDiameterOrWidth * IIf(flip = True, -1, 1), _
                                (upstreamPoint.Z - ceDP.MyPipe.InnerDiameterOrWidth / 2 + rise))

                ' From here, vertical distances are multiplied by ceP.ve and horizontal ones are
                ' not, so rise is recomputed for dropOffset in view units.
                rise = dropOffset * slope * ceP.ve
                Dim vDepth As Double = depth * ceP.ve
                ' The outline runs from pt1 on the pipe's slope at dropOffset, down by depth to
                ' pt2, back to the wall at pt3, down by dropSize to pt4, out to pt5 and up to the
                ' slope at pt6.
                Dim pt1 As New Point3d(dropPt.X + IIf(flip = True, -1, 1) * dropOffset, dropPt.Y + rise, dropPt.Z)
                Dim pt2 As New Point3d(dropPt.X + IIf(flip = True, -1, 1) * dropOffset, dropPt.Y - vDepth, dropPt.Z)
                Dim pt3 As New Point3d(dropPt.X, dropPt.Y - vDepth, dropPt.Z)
                Dim pt4 As New Point3d(dropPt.X, dropPt.Y - vDepth - dropSize * ceP.ve, dropPt.Z)
                Dim pt5 As New Point3d(dropPt.X + IIf(flip = True, -1, 1) * (dropOffset + dropSize), _
                                   dropPt.Y - vDepth - dropSize * ceP.ve, dropPt.Z)
                rise = (dropOffset + dropSize) * slope * ceP.ve
                Dim pt6 As New Point3d(dropPt.X + IIf(flip = True, -1, 1) * (dropOffset + dropSize), dropPt.Y + rise, dropPt.Z)
                Dim cPoints As New Autodesk.AutoCAD.Geometry.Point3dCollection _
                    From {pt1, pt2, pt3, pt4, pt5, pt6}
                ' One polyline is drawn per pass of the loop.
                Draw_Polyline(cPoints)
            End While
        End If
    End Sub

End Class
