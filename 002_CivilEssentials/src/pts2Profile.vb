' Places the points of a chosen point group onto a profile view as drawing objects. After the
' settings dialog and a profile view selection, loc_sta_os is run on each point against the view's
' alignment, and the points are sorted by ascending station. Each point is mapped into view
' coordinates from its station and elevation. A DBPoint or a block reference is added at the
' mapped spot, optionally with a vertical text label built from station, offset, elevation and
' description. Labels are pushed apart along X to stay at least 1.2 text heights apart, while the
' point or block keeps its true location.
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms

Public Class pts2Profile

#Region "Create Pts"
    ''' <summary>
    ''' Both dialogs must return OK or nothing is drawn, and the Using blocks dispose both forms.
    ''' </summary>
    Public Shared Sub Start()


        Dim db As Database = ceDatabase.GetCurDwg

        Using sf As New frmPts2Profile()
        If Util.ShowModalDialog(sf) = DialogResult.OK Then
            'first, select the ceProfileView, that is needed for both vertical and offset
            Using spvForm As New frmSelectProfileView()
            If Util.ShowModalDialog(spvForm) = DialogResult.OK Then
                Dim sPV As ceProfileView = spvForm.SelectItem
                Dim tH As Double = sf.TextHeight 'do not correct for drawing scale
                Dim blockname As String = sf.BlockName
                Dim blockScale As Double = sf.BlockScale
                Dim sGroup As cePointGroup = sf.SelectedPointGroup
                Dim PointCollection As ArrayList = sGroup.COMPointCollection
                ' Each point is run against the view's alignment before sorting, because the sort
                ' and the placement below both read the point's station.
                For Each pt As cePoint In PointCollection
                    pt.loc_sta_os(sPV.COMAlignment)
                Next pt
                ' SortOrder is set on cePoint itself, so it governs every comparison made by the
                ' ArrayList sort that follows.
                cePoint.SortOrder = cePoint.SortOrderType.StationASC
                PointCollection.Sort()
                'point base results
                With sPV
                    ' firstPoint holds the label position of the previous point. It starts at X 0,
                    ' or at X 999999 when the view is mirrored.
                    Dim firstPoint As Point3d = IIf(.mirr, New Point3d(999999, 0, 0), New Point3d(0, 0, 0))
                    For Each pt As cePoint In PointCollection
                        ' Station maps to X relative to xDgn, reversed when mirrored, and
                        ' elevation maps to Y scaled by ve above baseZ. With baseX 1000, xDgn 0
                        ' and station 120, X is 1120; with elevation 105, yDgn 100, ve 10 and
                        ' baseZ 500, Y is 550.
                        Dim xResult As Double = .baseX + IIf(.mirr, .xDgn - pt.station, pt.station - .xDgn)
                        Dim yResult As Double = (pt.elevation - .yDgn) * .ve + .baseZ
                        Dim onCrvPt As New Point3d(xResult, yResult, pt.elevation)
                        ' The true elevation is kept as Z, and origOnCrvPt keeps the unshifted
                        ' position for the point or block.
                        Dim origOnCrvPt As Point3d = onCrvPt
                        'make sure the point at least has 1.2 times the character width from the previous text
                        If .mirr Then
                            If onCrvPt.X > firstPoint.X Or Math.Abs(onCrvPt.X - firstPoint.X) < 1.2 * tH Then
                                onCrvPt = New Point3d(firstPoint.X - 1.2 * tH, onCrvPt.Y, onCrvPt.Z)
                            End If
                        Else
                            If (onCrvPt.X - firstPoint.X) < 1.2 * tH Then
                                onCrvPt = New Point3d(firstPoint.X + 1.2 * tH, onCrvPt.Y, onCrvPt.Z)
                            End If
                        End If
                        ' An empty block name draws a DBPoint; otherwise a block reference is
                        ' placed at the same unshifted position.
                        If blockname.Length = 0 Then
                            'insert point
                            Using bldr As New CompBldrCurSpace(db)
                                bldr.Start()
                                'Add the objects to the database
                                Dim acDBPoint As New DBPoint
                                acDBPoint.Position = origOnCrvPt
                                bldr.AddToDb(acDBPoint)
                                bldr.Commit()
                            End Using
                        Else
                            Using bldr As New CompBldrCurSpace(db)
                                bldr.Start()
                                Dim objId As ObjectId = ObjectId.Null
                                ' A block not yet defined in the drawing is looked up as the name
                                ' plus .dwg through the host's file search. If the file is not
                                ' found, the error is printed and logged and fName stays empty.
                                If Not bldr.SymbolTableRecExists(GetType(BlockTableRecord), blockname) Then
                                    'create the block table
                                    'new code to find the blockname in the support path
                                    Dim fName As String = "" 'fullname
                                    Try
                                        fName = HostApplicationServices.Current.FindFile(blockname & ".dwg", db, _
                                                                    FindFileHint.Default)
                                    Catch ex As _
                                        Autodesk.AutoCAD.Runtime.Exception
                                        'you land here if file not found.
                                        Util.Print_To_Command_Line( _
                                            " Can not find dwg block file: " & blockname & ".dwg. ")
                                        DebugProc.ddebug(1, "Util.Insert", ex)
                                    End Try

                                    ' The source database is created without a default drawing and
                                    ' without a document, read with shared read access and an
                                    ' empty password, then disposed once inserted. A block file
                                    ' that was not found places no block.
                                    If fName.Length > 0 Then
                                        Using acSourceDb As New Database(False, True)
                                            acSourceDb.ReadDwgFile(fName, _
                                                                   IO.FileShare.Read, True, "")
                                            objId = db.Insert(blockname, acSourceDb, False)
                                        End Using
                                    End If
                                Else
                                    objId = ceSymTbl.GetSymbolTableRecId( _
                                        GetType(BlockTableRecord), blockname, db)
                                End If
                                ' A null id skips the reference, but the builder is still
                                ' committed. The reference is scaled by blockScale equally on all
                                ' three axes.
                                If Not objId.IsNull Then
                                    Dim myInsertPt As New BlockReference(origOnCrvPt, objId)
                                    myInsertPt.ScaleFactors = New Scale3d( _
                                        blockScale, blockScale, blockScale)
                                    bldr.AddToDb(myInsertPt)
                                End If
                                bldr.Commit()
                            End Using
                        End If
                        'new for version 1.1.2 insert point number or others
                        If sf.chkDescriptor.Checked Or sf.chkElevation.Checked Or sf.chkOffset.Checked Or sf.chkStation.Checked Then
                            Using bldr As New CompBldrCurSpace(db)
                                bldr.Start()
                                Dim txt As New DBText
                                ' With chkOnPoint checked, the label sits at the shifted point;
                                ' otherwise it sits at that X on the baseZ line with Z 0. A
                                ' rotation of pi/2 makes the text vertical.
                                Dim txtOnCrvPt As Point3d = IIf(sf.chkOnPoint.Checked, onCrvPt, New _
                                    Point3d(onCrvPt.X, .baseZ, 0))
                                txt.Position = txtOnCrvPt
                                txt.Height = sf.TextHeight
                                txt.Rotation = Math.PI / 2
                                'default value
                                Dim txtString As String = ""
                                ' Parts are joined with single spaces in the order station,
                                ' offset, elevation, description. The text therefore starts with a
                                ' space when the station is included.
                                If sf.chkStation.Checked Then
                                    'reformat the station to add the plus
                                    txtString = String.Format(" {0}", CEUtil.AddPlus(pt.station))
                                End If
                                'place offset here
                                If sf.chkOffset.Checked Then
                                    Dim offsetString As String
                                    If sf.chkOffset.Checked Then
                                        ' The offset is written as its magnitude to
                                        ' CEUtil.DecPlace decimals, followed by the form's prefix
                                        ' and a side. A negative offset gets LT, and a zero or
                                        ' positive one gets RT.
                                        Dim sOffset As String = Converter.DistanceToString(Math.Abs(pt.offset), _
                                            DistanceUnitFormat.Decimal, CEUtil.DecPlace)
                                        Dim dirString As String = IIf(pt.offset < 0, "LT", "RT")
                                        offsetString = String.Format("{0} {1} {2}", sOffset, sf.TextPrefix, dirString)
                                    Else
                                        Dim sOffset As String = Converter.DistanceToString(pt.offset, _
                                            DistanceUnitFormat.Decimal, CEUtil.DecPlace)
                                        offsetString = String.Format("{0} {1}", sOffset, sf.TextPrefix)
                                    End If
                                    txtString = String.Format("{0} {1}", txtString, offsetString)
                                End If
                                If sf.chkElevation.Checked Then
                                    Dim sElevation As String = Converter.DistanceToString(pt.elevation, _
                                        DistanceUnitFormat.Decimal, CEUtil.DecPlace)
                                    txtString = String.Format("{0} {1}", txtString, sElevation)
                                End If
                                If sf.chkDescriptor.Checked Then
                                    txtString = String.Format("{0} {1}", txtString, pt.description)
                                End If
                                txt.TextString = txtString
                                bldr.AddToDb(txt)
                                bldr.Commit()
                            End Using

                        End If
                        ' The shifted position, not the true one, becomes the reference for the
                        ' next spacing check, so shifts can build up along a run of close points.
                        firstPoint = onCrvPt
                    Next pt
                End With
            End If
            End Using
        End If
        End Using
    End Sub

#End Region

End Class
