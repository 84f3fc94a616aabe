' Draws a drop pipe outline in a profile view as a six-point polyline. The user first picks a
' profile view, then picks a structure and a pipe connected to it, again and again. The dialog
' settings are asked for on the first pass only and reused on every later pass. Each pass takes
' the pipe end at the structure and works out the drop depth by the chosen option. It then scales
' vertical distances by the view's vertical exaggeration and draws the outline. The command ends
' when a pick returns False or the picked pipe is not connected to the structure.
Imports Autodesk.AECC.Interop
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms
Public Class DropPipe
    Public Sub MakeDropPipe()
        Dim myProfileView As New ceProfileView
        Dim myStructure As New ceStructure
        Dim myRefPipe As New cePipe
        Dim dropSize As Double
        Dim dropOffset As Double
        Dim opt As Integer
        Dim depth As Double
        Dim elevation As Double
        ' Stays False until the dialog has been shown once, so later picks reuse the same size,
        ' offset, option, depth and elevation.
        Dim firstLoop As Boolean = False
        If myProfileView.Pick_From_Drawing = False Then Exit Sub
        Do
            If myStructure.Pick_From_Profile("Pick a Structure (manhole), <ENTER> to exit") = False Then Exit Sub
            If myRefPipe.Pick_From_Profile("Pick a Pipe, <ENTER> to exit") = False Then Exit Sub
            ' The pipe must touch the structure at one of its two ends; otherwise the whole
            ' command stops rather than asking again.
            If myRefPipe.MyPipe.StartStructure.ObjectID <> myStructure.MyStructure.ObjectID And myRefPipe.MyPipe.EndStructure.ObjectID <> myStructure.MyStructure.ObjectID Then
                Util.MessageBoxError("Pipe and structure must be connected.")
                Exit Sub
            End If
            If firstLoop = False Then
                Using myInputTemp As New frmDropPipe
                    myInputTemp.txtDropSize.Text = myRefPipe.MyPipe.InnerDiameterOrWidth
                    myInputTemp.txtDropOffset.Text = 1
                    myInputTemp.txtDepth.Text = 1
                    Dim result As DialogResult = Util.ShowModalDialog(myInputTemp)
                    If result = DialogResult.Cancel Then
                        Exit Sub
                    End If
                    dropSize = myInputTemp.dropSize
                    dropOffset = myInputTemp.dropOffset
                    opt = myInputTemp.opt
                    depth = myInputTemp.depth
                    elevation = myInputTemp.elevation
                End Using
                firstLoop = True
            End If
            'find high/low point of pipe
            Dim hPt As Land.IAeccPoint3d
            Dim lPt As Land.IAeccPoint3d
            ' hPt is the pipe end at the picked structure and lPt the far end, whichever of them
            ' is higher.
            If myRefPipe.MyPipe.StartStructure.ObjectID = myStructure.MyStructure.ObjectID Then
                hPt = myRefPipe.MyPipe.StartPoint
                lPt = myRefPipe.MyPipe.EndPoint
            Else
                hPt = myRefPipe.MyPipe.EndPoint
                lPt = myRefPipe.MyPipe.StartPoint
            End If
            Dim hStation As Double
            Dim hOffset As Double
            Dim lStation As Double
            Dim lOffset As Double
            myProfileView.COMAlignment.StationOffset(hPt.X, hPt.Y, hStation, hOffset)
            myProfileView.COMAlignment.StationOffset(lPt.X, lPt.Y, lStation, lOffset)
            ' True when the structure end has the higher station, so the pipe runs toward lower
            ' stations and every horizontal offset below is applied in the negative X direction.
            Dim left As Boolean = hStation > lStation
            ' Option 1 measures depth down to the lowest connected pipe end, which can be the
            ' reference pipe itself. For example, a reference end at Z 100 with diameter 1, and a
            ' lowest end at Z 95 with diameter 0.5, give 100 - 0.5 - 95.25 = 4.25. With any other
            ' option than 1 or 2, the depth typed in the dialog is kept.
            If opt = 1 Then
                'find lowest connected pipe
                Dim temp As Double
                ' Starts high so that the first connected pipe end below it replaces it.
                Dim minConnectedPipeEL As Double = 99999
                Dim minConnectedPipeDia As Object = 0
                Dim yakPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
                Dim minpipe As Autodesk.AECC.Interop.Pipe.AeccPipe
                For i = 0 To myStructure.MyStructure.ConnectedPipesCount - 1
                    yakPipe = myStructure.MyStructure(i)
                    If yakPipe.StartStructure.ObjectID = myStructure.MyStructure.ObjectID Then
                        temp = yakPipe.StartPoint.Z
                    Else
                        temp = yakPipe.EndPoint.Z
                    End If
                    If temp < minConnectedPipeEL Then
                        minConnectedPipeEL = temp
                        minConnectedPipeDia = yakPipe.InnerDiameterOrWidth
                        minpipe = yakPipe
                    End If
                Next
                depth = hPt.Z - myRefPipe.MyPipe.InnerDiameterOrWidth / 2 - (minConnectedPipeEL + minConnectedPipeDia / 2)
            End If
            ' Option 2 measures from the reference pipe's Z at the structure, less half its
            ' diameter, down to the elevation entered.
            If opt = 2 Then
                'user specifies elevation
                depth = hPt.Z - myRefPipe.MyPipe.InnerDiameterOrWidth / 2 - elevation
            End If
            'find slope of pipe
            Dim m As Double = (lPt.Z - hPt.Z) / Math.Abs(hStation - lStation)
            Dim wallWidth As Double = myStructure.MyStructure.StructureDiameterOrWidth
            ' Vertical change over half the structure width, so the start point follows the pipe's
            ' slope out to the wall face on the pipe side.
            Dim q As Double = 0.5 * wallWidth * m 'assumes dropPipe is plum
            Dim startPipeLoc As Autodesk.AutoCAD.Geometry.Point3d = myProfileView.Calculate_Point(hStation + IIf(left, -0.5, 0.5) * wallWidth, hPt.Z - myRefPipe.MyPipe.InnerDiameterOrWidth / 2 + q) 'location of point on structure wall where drop pipe should start
            ' From here, vertical distances are multiplied by ve so they match the view's
            ' exaggeration, while horizontal offsets stay unscaled; for example, a depth of 4.25
            ' at ve 10 gives vDepth 42.5.
            q = dropOffset * m * myProfileView.ve
            Dim vDepth As Double = depth * myProfileView.ve
            'calculate points
            Dim p1 As New Point3d(startPipeLoc.X + IIf(left, -1, 1) * dropOffset, startPipeLoc.Y + q, startPipeLoc.Z)
            Dim p2 As New Point3d(startPipeLoc.X + IIf(left, -1, 1) * dropOffset, startPipeLoc.Y - vDepth, startPipeLoc.Z)
            Dim p3 As New Point3d(startPipeLoc.X, startPipeLoc.Y - vDepth, startPipeLoc.Z)
            Dim p4 As New Point3d(startPipeLoc.X, startPipeLoc.Y - vDepth - dropSize * myProfileView.ve, startPipeLoc.Z)
            Dim p5 As New Point3d(startPipeLoc.X + IIf(left, -1, 1) * (dropOffset + dropSize), startPipeLoc.Y - vDepth - dropSize * myProfileView.ve, startPipeLoc.Z)
            q = (dropOffset + dropSize) * m * myProfileView.ve
            Dim p6 As New Point3d(startPipeLoc.X + IIf(left, -1, 1) * (dropOffset + dropSize), startPipeLoc.Y + q, startPipeLoc.Z)
            Dim newPoints As New Point3dCollection()
            newPoints.Add(p1)
            newPoints.Add(p2)
            newPoints.Add(p3)
            newPoints.Add(p4)
            newPoints.Add(p5)
            newPoints.Add(p6)
            ' Each pass draws one polyline through the six points and then goes back to picking.
            Dim newPL As ObjectId = CEUtil.Draw_Polyline(newPoints)
        Loop
    End Sub
End Class
