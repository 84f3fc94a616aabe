' Plots the points of a chosen point group into a chosen profile view, with an optional block and
' an optional vertical text label for each point. Start shows two dialogs, computes each point's
' station, offset and elevation against the view's alignment, and sorts the points by station. It
' then maps each point into view coordinates and writes each entity in its own transaction. Labels
' are pushed apart along X from the previous label, so their placement depends on the sorted
' order.
Imports System.Math
Imports Autodesk.AutoCAD.Runtime             'for Global.Autodesk.Autocad.Runtime.Exception
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class pts2Profile
    ''' <summary>
    ''' If either dialog is cancelled, the forms created so far are disposed and nothing is drawn.
    ''' After that, the Finally block disposes both forms.
    ''' </summary>
    Public Shared Sub Start()

        Dim cdDb As Database = ceDatabase.GetCurDwg
        Dim frmGT As frmPts2Profile = New frmPts2Profile
        If Util.ShowModalDialog(frmGT) <> vbOK Then
            frmGT.Dispose()
            Exit Sub
        End If

        Dim frmSelect As frmSelectProfileView = New frmSelectProfileView
        If Util.ShowModalDialog(frmSelect) <> vbOK Then
            frmSelect.Dispose()
            frmGT.Dispose()
            Exit Sub
        End If
        Try
        Dim p As ceProfileView = frmSelect.SelectItem

        Dim dblTextHeight As Double = frmGT.TextHeight
        Dim strBlockname As String = frmGT.BlockName
        Dim dblBlockScale As Double = frmGT.BlockScale

        '---sort by station

        Dim arlPoints As ArrayList = frmGT.SelectedPointGroup.COMPointCollection
        For Each pnt As CePoint In arlPoints
            ' loc_sta_os fills in the point's station and offset along the view's alignment. It
            ' must run before the sort, which orders the points by station.
            pnt.loc_sta_os(p.COMAlignment)
        Next pnt
        ' SortOrder is shared across all CePoint objects, so it is set just before Sort.
        CePoint.SortOrder = CePoint.SortOrderType.StationASC
        arlPoints.Sort()
        ' IIf returns Object, hence the CType. This value is only the starting reference for the
        ' label spacing check.
        Dim basept As Point3d = CType(IIf(p.mirr, New Point3d(999999.0, 0.0, 0.0), New Point3d(0.0, 0.0, 0.0)), Point3d)
        For Each pnt As CePoint In arlPoints
            ' In a mirrored view the stations run leftwards. For example, baseX 500, xDgn 100 and
            ' station 150 give x 550, or 450 when mirrored. With elevation 102, yDgn 100, ve 10
            ' and baseZ 200, y is 220.
            Dim x As Double = p.baseX + IIf(p.mirr, p.xDgn - pnt.station, pnt.station - p.xDgn)
            Dim y As Double = (pnt.elevation - p.yDgn) * p.ve + p.baseZ
            Dim ptTemp3d As New Point3d(x, y, pnt.elevation)
            ' ptLoc keeps the true position for the point or block. ptTemp3d may be shifted for
            ' the label only.
            Dim ptLoc As Point3d = ptTemp3d
            If p.mirr Then
                ' Keeps each label at least 1.2 text heights from the previous one. With text
                ' height 2, labels at x 500 and 501 become 500 and 502.4. In a mirrored view they
                ' move leftwards instead.
                If ptTemp3d.X > basept.X Or Abs(ptTemp3d.X - basept.X) < 1.2 * dblTextHeight Then
                    ptTemp3d = New Point3d(basept.X - 1.2 * dblTextHeight, ptTemp3d.Y, ptTemp3d.Z)
                End If
            Else
                If ptTemp3d.X - basept.X < 1.2 * dblTextHeight Then
                    ptTemp3d = New Point3d(basept.X + 1.2 * dblTextHeight, ptTemp3d.Y, ptTemp3d.Z)
                End If
            End If


            ' With no block name, a plain DBPoint is placed at the true position.
            If strBlockname.Length = 0 Then
                Using acTrans As New CompBldrCurSpace(cdDb)
                    acTrans.Start()
                    Dim pntNew As New DBPoint
                    pntNew.Position = ptLoc
                    acTrans.AddToDb(pntNew)
                    acTrans.Commit()
                End Using
            Else
                Using acTrans As New CompBldrCurSpace(cdDb)
                    acTrans.Start()
                    Dim blkId As ObjectId = ObjectId.Null
                    ' A block not yet defined in the drawing is searched for as a file named after
                    ' the block. If it is found, it is read into a side database and inserted
                    ' under that name.
                    If Not acTrans.SymbolTableRecExists(GetType(BlockTableRecord), strBlockname) Then
                        Dim strPath As String = ""
                        Try
                            strPath = HostApplicationServices.Current.FindFile(strBlockname & ".dwg", cdDb, FindFileHint.Default)
                        Catch ex As Global.Autodesk.AutoCAD.Runtime.Exception
                            Util.Print_To_Command_Line(" Can not find dwg block file: " & strBlockname & ".dwg. ")
                            DebugProc.ddebug(1, "Util.Insert", ex)
                        End Try
                        ' A side database with no default objects and no document is used only to
                        ' read the block drawing, then disposed once it is inserted. A block file
                        ' that was not found places no block.
                        If strPath.Length > 0 Then
                            Using acSideDb As New Database(False, True)
                                acSideDb.ReadDwgFile(strPath, System.IO.FileShare.Read, True, "")
                                blkId = cdDb.Insert(strBlockname, acSideDb, False)
                            End Using
                        End If
                    Else
                        blkId = ceSymTbl.GetSymbolTableRecId(GetType(BlockTableRecord), strBlockname, cdDb)
                    End If

                    ' No block is placed when neither lookup produced a definition.
                    If Not blkId.IsNull Then
                        Dim newRef As New BlockReference(ptLoc, blkId)
                        newRef.ScaleFactors = New Scale3d(dblBlockScale, dblBlockScale, dblBlockScale)
                        acTrans.AddToDb(newRef)
                    End If
                    acTrans.Commit()
                End Using
            End If

            ' The label is made only when description, elevation, offset or station is checked.
            If frmGT.chkDescriptor.Checked Or frmGT.chkElevation.Checked Or frmGT.chkOffset.Checked Or frmGT.chkStation.Checked Then
                Using acTrans As New CompBldrCurSpace(cdDb)
                    acTrans.Start()
                    Dim pntnewText As New DBText
                    ' The label sits at the shifted point, or at baseZ when it is not on the
                    ' point. It is rotated a quarter turn so it reads vertically.
                    Dim location As Point3d = CType(IIf(frmGT.chkOnPoint.Checked, ptTemp3d, New Point3d(ptTemp3d.X, p.baseZ, 0.0)), Point3d)
                    pntnewText.Position = location
                    pntnewText.Height = frmGT.TextHeight
                    pntnewText.Rotation = PI / 2
                    '---TextString
                    Dim strText As String = ""
                    If frmGT.chkStation.Checked Then
                        ' The parts are joined in the order station, offset, elevation,
                        ' description, each preceded by a space.
                        strText = $" {CEUtil.AddPlus(pnt.station)}"
                    End If
                    If frmGT.chkOffset.Checked Then
                        Dim offsetText As String
                        If frmGT.chkOffset.Checked Then
                            ' The offset is written as an absolute value with the prefix. A
                            ' negative offset ends in LT and any other in RT.
                            Dim strTemp As String = Autodesk.AutoCAD.Runtime.Converter.DistanceToString(Math.Abs(pnt.offset), Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Decimal, CEUtil.DecPlace)
                            offsetText = $"{strTemp} {frmGT.TextPrefix} {IIf(pnt.offset < 0, "LT", "RT")}"
                        Else
                            Dim strTemp As String = Autodesk.AutoCAD.Runtime.Converter.DistanceToString(pnt.offset, Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Decimal, CEUtil.DecPlace)
                            offsetText = $"{strTemp} {frmGT.TextPrefix}"
                        End If
                        strText = $"{strText} {offsetText}"
                    End If
                    If frmGT.chkElevation.Checked Then
                        Dim strTemp As String = Autodesk.AutoCAD.Runtime.Converter.DistanceToString(pnt.elevation, Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Decimal, CEUtil.DecPlace)
                        strText = $"{strText} {strTemp}"
                    End If
                    If frmGT.chkDescriptor.Checked Then
                        strText = $"{strText} {pnt.description}"
                    End If
                    pntnewText.TextString = strText
                    acTrans.AddToDb(pntnewText)
                    acTrans.Commit()
                End Using
            End If
            ' The next point's label is spaced from this label's shifted position, not from its
            ' true position, so shifts carry along.
            basept = ptTemp3d
        Next pnt
        p = Nothing

        Finally
        frmSelect.Dispose()
        frmGT.Dispose()
        End Try
    End Sub
End Class
