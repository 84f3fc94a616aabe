' Plots a chosen point group into a chosen profile view. It shows frmPts2Profile and then
' frmSelectProfileView. Each point gets its station and offset against the view's alignment, and
' the list is then sorted by ascending station. For each point it turns station and elevation into
' view drawing coordinates and places a DBPoint, or a block reference, at that exact spot. It can
' also add a vertical text label, moved along X so labels stay at least 1.2 text heights apart.
' Each entity goes into its own CompBldrCurSpace transaction, committed at once.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Class pts2Profile

    ''' <summary>
    ''' Both dialogs must return OK, or nothing is drawn; the first supplies the point group and
    ''' label options, the second the profile view.
    ''' </summary>
    Public Shared Sub Start()
        Dim curdwg As Database = ceDatabase.GetCurDwg

        Using frm As New frmPts2Profile
        If Util.ShowModalDialog(frm) = DialogResult.OK Then
            Dim pfv As ceProfileView
            Using frm2 As New frmSelectProfileView
            If Util.ShowModalDialog(frm2) = DialogResult.OK Then
                pfv = frm2.SelectItem
                Dim TextHeight As Double = frm.TextHeight
                Dim BlockName As String = frm.BlockName
                Dim BlockScale As Double = frm.BlockScale

                Dim myPts As ArrayList = frm.SelectedPointGroup.COMPointCollection

                For Each cepnt As cePoint In myPts
                    ' Station and offset are worked out against the view's alignment before
                    ' sorting, since both the sort and the coordinates need them.
                    cepnt.loc_sta_os(pfv.COMAlignment)
                Next

                ' The station sort order is set just before Sort so the points are laid out left
                ' to right in station order, which the label spacing below relies on.
                cePoint.SortOrder = cePoint.SortOrderType.StationASC
                myPts.Sort()

                With pfv

                    ' In a mirrored view X falls as station rises, so the start value of 999999
                    ' keeps the first label from being moved.
                    Dim prevpnt3d As Point3d = IIf(.mirr, New Point3d(999999, 0, 0), New Point3d(0, 0, 0))  'first text points are compared to this point, setting initial value to origin will not affect its functionality

                    For Each cepnt As cePoint In myPts

                        ' Example: baseX 1000, xDgn 200 and station 250 give x 1050, or 950 when
                        ' mirrored. Elevation 105, yDgn 100, ve 10 and baseZ 500 give y 550; Z
                        ' keeps the real elevation.
                        Dim x As Double = .baseX + IIf(.mirr, .xDgn - cepnt.station, cepnt.station - .xDgn)
                        Dim y As Double = ((cepnt.elevation - .yDgn) * .ve) + .baseZ
                        Dim pnt3d As New Point3d(x, y, cepnt.elevation)
                        ' The marker uses this unmoved spot, while pnt3d may be shifted to space
                        ' out the labels.
                        Dim textLocPnt3 As Point3d = pnt3d

                        If .mirr Then
                            ' In a mirrored view a label to the right of the last one, or within
                            ' 1.2 heights of it, is moved to 1.2 heights left of it.
                            If pnt3d.X > prevpnt3d.X Or Math.Abs(pnt3d.X - prevpnt3d.X) < 1.2 * TextHeight Then
                                pnt3d = New Point3d(prevpnt3d.X - (1.2 * TextHeight), pnt3d.Y, pnt3d.Z)
                            End If
                        Else
                            ' Example: with text height 2.5 the gap is 3, so a point at X 1051
                            ' after a label at 1050 is moved to 1053.
                            If pnt3d.X - prevpnt3d.X < 1.2 * TextHeight Then
                                pnt3d = New Point3d(prevpnt3d.X + (1.2 * TextHeight), pnt3d.Y, pnt3d.Z)
                            End If
                        End If

                        ' An empty block name means a plain DBPoint is placed as the marker.
                        If BlockName.Length = 0 Then
                            'Place points if no Block
                            Using TRMpts As CompBldrCurSpace = New CompBldrCurSpace(curdwg)
                                TRMpts.Start()
                                Dim TRMpt As New DBPoint
                                TRMpt.Position = textLocPnt3
                                TRMpts.AddToDb(TRMpt)
                                TRMpts.Commit()
                            End Using
                        Else
                            'Place block if exists
                            Using BlockRefSpace As CompBldrCurSpace = New CompBldrCurSpace(curdwg)
                                BlockRefSpace.Start()
                                Dim blockId As ObjectId = ObjectId.Null

                                ' A block not yet in the drawing is looked up as name.dwg on the
                                ' search paths, read into a side database and inserted as a
                                ' definition.
                                If Not BlockRefSpace.SymbolTableRecExists(GetType(BlockTableRecord), BlockName) Then

                                    Dim filename As String = ""

                                    Try
                                        filename = HostApplicationServices.Current.FindFile(String.Concat(BlockName, ".dwg"), curdwg, FindFileHint.Default)
                                    Catch ex As Exception
                                        Util.Print_To_Command_Line(" Can not find dwg block file: " & BlockName & ".dwg. ")
                                        DebugProc.ddebug(1, "Util.Insert", ex)
                                    End Try

                                    ' If the file was not found or FindFile threw, blockId stays
                                    ' Null, so no reference is added but the transaction is still
                                    ' committed.
                                    If filename.Length > 0 Then
                                        Using dbBlock As New Database(False, True)
                                            dbBlock.ReadDwgFile(filename, IO.FileShare.Read, True, "")
                                            blockId = curdwg.Insert(BlockName, dbBlock, False)
                                        End Using
                                    End If
                                Else

                                    blockId = ceSymTbl.GetSymbolTableRecId(GetType(BlockTableRecord), BlockName, curdwg)

                                End If

                                If Not blockId.IsNull Then
                                    Dim insObj As New BlockReference(textLocPnt3, blockId)

                                    ' The scale is the same on all three axes, taken from the
                                    ' dialog.
                                    insObj.ScaleFactors = New Scale3d(BlockScale, BlockScale, BlockScale)

                                    BlockRefSpace.AddToDb(insObj)
                                End If

                                BlockRefSpace.Commit()

                            End Using
                        End If

                        ' Text is created only when station, offset, elevation or description is checked.
                        If frm.chkDescriptor.Checked Or frm.chkElevation.Checked Or frm.chkOffset.Checked Or frm.chkStation.Checked Then
                            'Place Text
                            Using itemIdText As CompBldrCurSpace = New CompBldrCurSpace(curdwg)
                                itemIdText.Start()

                                Dim itemText As New DBText

                                ' With chkOnPoint the label sits at the possibly moved point;
                                ' otherwise it sits on the view's base line at Z 0.
                                Dim TxtPoint As Point3d = IIf(frm.chkOnPoint.Checked, pnt3d, New Point3d(pnt3d.X, .baseZ, 0))

                                itemText.Position = TxtPoint
                                itemText.Height = frm.TextHeight
                                ' A rotation of PI/2 makes the label read vertically.
                                itemText.Rotation = System.Math.PI / 2

                                Dim strTxt As String = ""

                                ' Label parts are added in this order: station, offset, elevation,
                                ' description, each after a space.
                                If frm.chkStation.Checked Then strTxt = String.Format(" {0}", CEUtil.AddPlus(cepnt.station))

                                If frm.chkOffset.Checked Then
                                    ' The offset is shown as its absolute value, then the prefix,
                                    ' then LT when negative or RT otherwise, to CEUtil.DecPlace
                                    ' places.
                                    strTxt = String.Format("{0} {1}", strTxt, If(frm.chkOffset.Checked,
                                                                       String.Format("{0} {1} {2}", Converter.DistanceToString(Math.Abs(cepnt.offset), DistanceUnitFormat.Decimal, CEUtil.DecPlace), frm.TextPrefix, IIf(cepnt.offset < 0, "LT", "RT")),
                                                                       String.Format("{0} {1}", Converter.DistanceToString(cepnt.offset, DistanceUnitFormat.Decimal, CEUtil.DecPlace), frm.TextPrefix)))
                                End If

                                If frm.chkElevation.Checked Then strTxt = String.Format("{0} {1}", strTxt, Converter.DistanceToString(cepnt.elevation, DistanceUnitFormat.Decimal, CEUtil.DecPlace))

                                If frm.chkDescriptor.Checked Then strTxt = String.Format("{0} {1}", strTxt, cepnt.description)

                                itemText.TextString = strTxt

                                itemIdText.AddToDb(itemText)

                                itemIdText.Commit()

                            End Using
                        End If

                        ' The moved position is kept even when no label is drawn, so spacing
                        ' always follows on from the last computed label spot.
                        prevpnt3d = pnt3d

                    Next

                End With

            End If
            End Using

        End If
        End Using

    End Sub

End Class
