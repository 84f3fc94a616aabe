' Draws a drop-pipe outline in a profile view for each structure and connected pipe the user
' picks, repeating until a pick is ended with ENTER. Dialog values are read once and reused on
' every later pass. Each pass orients the pipe from the structure, finds depth and flow slope, and
' draws a six-vertex polyline.
Imports Autodesk.AutoCAD.Geometry

Public Class DropPipe
    Sub MakeDropPipe()
        Dim myView As New ceProfileView
        Dim myStructure As New ceStructure
        Dim myPipe As New cePipe

        Dim dropSize, dropOffset As Double
        Dim depth, elevation As Double
        Dim opt As Integer
        ' Stays false only until the first dialog is accepted, so later passes skip the dialog.
        Dim allSet As Boolean = False
        Dim pt1, pt2 As Autodesk.AECC.Interop.Land.IAeccPoint3d
        Dim sta1, sta2, off1, off2 As Double
        Dim flow As Boolean
        Dim slope, dropDist, a As Double
        Dim p1, p2, p3, p4, p5, p6, p7 As Point3d
        Dim listOfPoints As Point3dCollection


        If Not myView.Pick_From_Drawing Then Exit Sub

WhilePicking:
        'Loop until user presses <ENTER>
        If Not myStructure.Pick_From_Profile("Pick a Structure (manhole), <ENTER> to exit") Then Exit Sub
        ' A False pick (ENTER) ends the command and so ends the GoTo loop.
        If Not myPipe.Pick_From_Profile("Pick a Pipe, <ENTER> to exit") Then Exit Sub

        ' The picked structure must sit at one of the pipe's two ends, or the whole command stops.
        If myPipe.MyPipe.StartStructure.ObjectID <> myStructure.MyStructure.ObjectID And _
           myPipe.MyPipe.EndStructure.ObjectID <> myStructure.MyStructure.ObjectID Then
            Util.MessageBoxError("Pipe and structure must be connected.")
            Exit Sub
        End If

        If allSet = False Then
            'Show the drop pipe dialog
            Dim dlg As New frmDropPipe
            dlg.txtDropSize.Text = myPipe.MyPipe.InnerDiameterOrWidth
            dlg.txtDropOffset.Text = "1"
            dlg.txtDepth.Text = "1"
            If Util.ShowModalDialog(dlg) = DialogResult.Cancel Then dlg.Dispose() : Exit Sub
            dropSize = dlg.dropSize
            dropOffset = dlg.dropOffset
            opt = dlg.opt
            depth = dlg.depth
            elevation = dlg.elevation
            dlg.Dispose()
            allSet = True
        End If
        ' pt1 is always the pipe end at the structure and pt2 the far end.
        If myPipe.MyPipe.StartStructure.ObjectID = myStructure.MyStructure.ObjectID Then
            pt1 = myPipe.MyPipe.StartPoint
            pt2 = myPipe.MyPipe.EndPoint
        Else
            pt1 = myPipe.MyPipe.EndPoint
            pt2 = myPipe.MyPipe.StartPoint
        End If
        'get the sta and offset
        myView.COMAlignment.StationOffset(pt1.X, pt1.Y, sta1, off1)
        ' Flow is true when the structure's station exceeds the far end's, and then each
        ' horizontal step below uses -1 (toward lower X).
        myView.COMAlignment.StationOffset(pt2.X, pt2.Y, sta2, off2)
        'check to see which way the pipe flows
        flow = (sta1 > sta2)

        If opt = 1 Then
            'get the smallest pipe inventert
            Dim i As Integer
            Dim p As Autodesk.AECC.Interop.Pipe.AeccPipe
            Dim e As Double
            ' Starts high so a lower connected end replaces it; size stays 0 if no end is below
            ' 99999.
            Dim pinv As Double = 99999
            Dim size As Object = 0
            For i = 0 To myStructure.MyStructure.ConnectedPipesCount - 1  'loop through all pipes
                p = myStructure.MyStructure.ConnectedPipe(i)
                If p.StartStructure.ObjectID = myStructure.MyStructure.ObjectID Then
                    e = p.StartPoint.Z
                Else
                    e = p.EndPoint.Z
                End If
                If e < pinv Then
                    pinv = e
                    size = p.InnerDiameterOrWidth
                End If
            Next
            ' Measured from pt1.Z less half the picked pipe's diameter down to the lowest
            ' connected end plus half that pipe's size.
            depth = pt1.Z - myPipe.MyPipe.InnerDiameterOrWidth / 2 - (pinv + (size / 2))
        End If
        If opt = 2 Then
            'set the depth to be the same as the value given
            depth = pt1.Z - myPipe.MyPipe.InnerDiameterOrWidth / 2 - elevation
        End If

        'calculate the slope
        slope = (pt2.Z - pt1.Z) / Math.Abs(sta2 - sta1)  ' this is the flow slope

        'calculate the drop pipe distance
        dropDist = myStructure.MyStructure.StructureDiameterOrWidth
        ' Slope is rise per station from structure end to far end, e.g. Z 100 to 101 over 20
        ' stations gives 0.05; a 4-unit structure then gives a = 0.5*4*0.05 = 0.1, the rise from
        ' centre to wall.
        a = 0.5 * dropDist * slope
        'calculate point 1
        p1 = myView.Calculate_Point(sta1 + IIf(flow, -0.5, 0.5) * dropDist, pt1.Z - myPipe.MyPipe.InnerDiameterOrWidth / 2 + a)
        'Calculate the elevation distance along the pipe
        a = dropOffset * slope * myView.ve
        'Increase the depth by the vertical exa.
        Dim vDepth As Double = depth * myView.ve
        'Point second point
        p2 = New Point3d(p1.X + IIf(flow, -1, 1) * dropOffset, p1.Y + a, p1.Z)
        'Point third point
        p3 = New Point3d(p1.X + IIf(flow, -1, 1) * dropOffset, p1.Y - vDepth, p1.Z)
        'Point 4
        p4 = New Point3d(p1.X, p1.Y - vDepth, p1.Z)
        'Point 5
        p5 = New Point3d(p1.X, p1.Y - vDepth - dropSize * myView.ve, p1.Z)
        'Point  6
        p6 = New Point3d(p1.X + IIf(flow, -1, 1) * (dropOffset + dropSize), p1.Y - vDepth - dropSize * myView.ve, p1.Z)
        'Elevation distance to the last point
        a = (dropOffset + dropSize) * slope * myView.ve
        'Point 7
        p7 = New Point3d(p1.X + IIf(flow, -1, 1) * (dropOffset + dropSize), p1.Y + a, p1.Z)

        ' Vertices run along the pipe slope by dropOffset, down the exaggerated depth, back to the
        ' wall, down by dropSize, out to dropOffset+dropSize, and up to the slope line; p1 is not
        ' drawn.
        listOfPoints = New Point3dCollection
        listOfPoints.Add(p2)
        listOfPoints.Add(p3)
        listOfPoints.Add(p4)
        listOfPoints.Add(p5)
        listOfPoints.Add(p6)
        listOfPoints.Add(p7)
        CEUtil.Draw_Polyline(listOfPoints)

        GoTo WhilePicking

    End Sub

End Class
