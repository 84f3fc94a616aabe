' Asks the user to pick a profile view, then loops over picked structure and pipe pairs, drawing a
' polyline beside each structure that outlines a drop pipe. A dialog shown only for the first pair
' sets the drop diameter, the horizontal offset and how depth is found: from the lowest connected
' pipe (option 1), from a target elevation (option 2), or otherwise the typed depth. Pipe ends are
' turned into stations on the view's alignment. From the structure face onward, horizontal
' distances go straight onto X, and vertical distances are multiplied by the view's vertical
' exaggeration.
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AutoCAD.Geometry

Public Class DropPipe

    Public Sub MakeDropPipe()
        Dim theProfileView As New ceProfileView()
        Dim theStructure As New ceStructure()
        Dim thePipe As New cePipe()

        Dim dropPipeDiameter As Double
        Dim dropPipeOffset As Double
        Dim dropPipeOption As Integer , dropPipeDepth As Double, dropPipeElevation As Double
        ' Later pairs in the loop reuse the first dialog's values without asking again.
        Dim alreadPromptDlgDropPipe As Boolean = False

        If theProfileView.Pick_From_Drawing() Then
            Do
                ' OrElse skips the pipe prompt once the structure pick fails, and either failed
                ' pick ends the loop.
                If Not (theStructure.Pick_From_Profile("Pick a Structure (manhole), <ENTER> to exit")) OrElse Not (thePipe.Pick_From_Profile("Pick a Pipe, <ENTER> to exit")) Then
                    Exit Do
                End If

                ' A pipe touching the structure at neither end stops the whole command, not just
                ' this pair.
                If Not (thePipe.MyPipe.StartStructure.ObjectID = theStructure.MyStructure.ObjectID) And Not (thePipe.MyPipe.EndStructure.ObjectID = theStructure.MyStructure.ObjectID) Then
                    Util.MessageBoxError("Pipe and structure must be connected.")
                    Exit Sub
                End If
                Dim ptPipeEnd As Land.IAeccPoint3d, ptPipeStart As Land.IAeccPoint3d
                Dim sta1 As Double, offset1 As Double
                Dim sta2 As Double, offset2 As Double
                Dim isPtEndGreaterPtStart As Boolean       'Is pipeEnd greater than pipeStart
                Dim slope As Double, offsetAveStruc As Double
                Dim ptStruc As Point3d
                Dim structureWidth As Double

                Dim ptBend1 As Point3d
                Dim ptBend2 As Point3d

                Dim ptOffsetDropPipe1 As Point3d
                Dim ptOffsetDropPipe2 As Point3d

                Dim ptDropPipeEnd As Point3d
                Dim ptDropPipeStart As Point3d

                If Not (alreadPromptDlgDropPipe) Then
                    Using DlgDropPipe As New frmDropPipe
                        ' Drop size defaults to the picked pipe's own inner diameter.
                        DlgDropPipe.txtDropSize.Text = thePipe.MyPipe.InnerDiameterOrWidth
                        DlgDropPipe.txtDropOffset.Text = "1"
                        DlgDropPipe.txtDepth.Text = "1"
                        Select Case Util.ShowModalDialog(DlgDropPipe)
                            Case DialogResult.Cancel
                                Exit Do
                            Case Else
                        End Select
                        dropPipeDiameter = DlgDropPipe.dropSize
                        dropPipeOffset = DlgDropPipe.dropOffset
                        dropPipeOption = DlgDropPipe.opt
                        dropPipeDepth = DlgDropPipe.depth
                        dropPipeElevation = DlgDropPipe.elevation
                    End Using
                    alreadPromptDlgDropPipe = True
                End If

                ' Orients the pipe so ptPipeStart is always the end at the picked structure and
                ' ptPipeEnd the far end, whichever way the pipe was drawn.
                If thePipe.MyPipe.StartStructure.ObjectID = theStructure.MyStructure.ObjectID Then
                    ptPipeStart = thePipe.MyPipe.StartPoint
                    ptPipeEnd = thePipe.MyPipe.EndPoint
                Else
                    ptPipeStart = thePipe.MyPipe.EndPoint
                    ptPipeEnd = thePipe.MyPipe.StartPoint
                End If

                theProfileView.COMAlignment.StationOffset(ptPipeStart.X, ptPipeStart.Y, sta1, offset1)
                theProfileView.COMAlignment.StationOffset(ptPipeEnd.X, ptPipeEnd.Y, sta2, offset2)

                ' True when the structure end has the higher station, i.e. the pipe runs toward
                ' lower stations; the drop geometry then steps in the negative X direction.
                isPtEndGreaterPtStart = (sta1 > sta2)

                If (dropPipeOption = 1) Then       'if user set drop depth by the lowest connected pipe invert
                    Dim structPipe As AeccPipe
                    Dim lowestPipeInvert As Double, lowestPipeDiameter As Double
                    ' 99999 acts as a ceiling that the first real invert replaces; the picked pipe
                    ' is itself connected, so at least one pipe is checked.
                    lowestPipeInvert = 99999
                    lowestPipeDiameter = 0

                    For i = 0 To theStructure.MyStructure.ConnectedPipesCount - 1
                        structPipe = theStructure.MyStructure.ConnectedPipe(i)
                        Dim pipeInvert As Double
                        ' Each pipe's Z is taken at the end that touches this structure.
                        If (structPipe.StartStructure.ObjectID = theStructure.MyStructure.ObjectID) Then
                            pipeInvert = structPipe.StartPoint.Z
                        Else
                            pipeInvert = structPipe.EndPoint.Z
                        End If
                        If pipeInvert < lowestPipeInvert Then
                            lowestPipeInvert = pipeInvert
                            lowestPipeDiameter = structPipe.InnerDiameterOrWidth
                        End If
                    Next
                    ' Example: structure-end Z 100 and diameter 1 give 99.5; lowest connected Z 95
                    ' with diameter 0.5 gives 95.25, so the depth is 4.25.
                    dropPipeDepth = ptPipeStart.Z - thePipe.MyPipe.InnerDiameterOrWidth / 2 - (lowestPipeInvert + lowestPipeDiameter / 2)
                End If

                If (dropPipeOption = 2) Then   'if user set drop depth by elevation
                    ' Example: Z 100, diameter 1, target elevation 96 gives a depth of 3.5.
                    dropPipeDepth = ptPipeStart.Z - thePipe.MyPipe.InnerDiameterOrWidth / 2 - dropPipeElevation
                End If

                ' Rise over horizontal run. The run is absolute, so the sign comes only from the Z
                ' difference.
                slope = (ptPipeEnd.Z - ptPipeStart.Z) / Math.Abs(sta1 - sta2)
                structureWidth = theStructure.MyStructure.StructureDiameterOrWidth

                'Get attachment point on structure
                offsetAveStruc = 0.5 * structureWidth * slope
                ' Steps half the structure width from the structure-end station toward the pipe
                ' and raises the elevation by that run times slope. Example: station 100, width 4,
                ' slope 0.02 gives station 102 and +0.04. The result serves as the drawing point
                ' for the rest of the steps.
                ptStruc = theProfileView.Calculate_Point(sta1 + IIf(isPtEndGreaterPtStart, -0.5, 0.5) * structureWidth, ptPipeStart.Z - thePipe.MyPipe.InnerDiameterOrWidth / 2 + offsetAveStruc)

                'Get first bend on pipe
                offsetAveStruc = dropPipeOffset * slope * theProfileView.ve
                Dim veDepth As Double = dropPipeDepth * theProfileView.ve
                ' ptBend1 follows the pipe slope out by the offset; ptBend2 lies straight below it
                ' by the scaled depth.
                ptBend1 = New Point3d(ptStruc.X + IIf(isPtEndGreaterPtStart, -1, 1) * dropPipeOffset, ptStruc.Y + offsetAveStruc, ptStruc.Z)
                ptBend2 = New Point3d(ptStruc.X + IIf(isPtEndGreaterPtStart, -1, 1) * dropPipeOffset, ptStruc.Y - veDepth, ptStruc.Z)

                'Calculate bend points at the structure
                ptOffsetDropPipe1 = New Point3d(ptStruc.X, ptStruc.Y - veDepth, ptStruc.Z)
                ' Both points are on the structure's X, spaced one scaled drop diameter apart
                ' vertically at the bottom of the drop.
                ptOffsetDropPipe2 = New Point3d(ptStruc.X, ptStruc.Y - veDepth - dropPipeDiameter * theProfileView.ve, ptStruc.Z)

                'Get end drop pipe attachement point
                ptDropPipeEnd = New Point3d(ptStruc.X + IIf(isPtEndGreaterPtStart, -1, 1) * (dropPipeOffset + dropPipeDiameter), ptStruc.Y - veDepth - dropPipeDiameter * theProfileView.ve, ptStruc.Z)

                'Get move start point vertically where second bend occurs
                offsetAveStruc = (dropPipeOffset + dropPipeDiameter) * slope * theProfileView.ve
                ' Rises back to the sloped pipe line at offset plus diameter, giving the drop a
                ' width of one diameter.
                ptDropPipeStart = New Point3d(ptStruc.X + IIf(isPtEndGreaterPtStart, -1, 1) * (dropPipeOffset + dropPipeDiameter), ptStruc.Y + offsetAveStruc, ptStruc.Z)

                ' The add order is the drawing order: out along the slope, down, across to the
                ' structure, down one diameter, back out, then up to the pipe line.
                Dim ptColl As New Point3dCollection
                ptColl.Add(ptBend1)
                ptColl.Add(ptBend2)
                ptColl.Add(ptOffsetDropPipe1)
                ptColl.Add(ptOffsetDropPipe2)
                ptColl.Add(ptDropPipeEnd)
                ptColl.Add(ptDropPipeStart)

                CEUtil.Draw_Polyline(ptColl)
            Loop
        End If
    End Sub

End Class
