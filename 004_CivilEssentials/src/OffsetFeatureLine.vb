' Offsets a Civil 3D feature line sideways by a given distance and adds the result as a new
' feature line. qF_OffsetFeatureLine accepts either a COM feature line or a picked feature-line
' database object; the latter is matched to its COM counterpart by handle. It then copies the
' vertices and bulges into a temporary polyline, offsets that polyline, and builds the new feature
' line from the first offset curve in the source line's site. Elevations and display properties
' are copied from the source, and the temporary curves are erased. The three public COM fields are
' shared state: Civil3DObtained must fill them before the site lookups run. qF_GetAngle and
' qF_Polar are standalone plan-geometry helpers.
Option Compare Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land
Imports System.Runtime.InteropServices

Public Class OffsetFeatureLine
    ''' <summary>
    ''' The Civil 3D COM application, active document and database. They stay Nothing until
    ''' Civil3DObtained runs and are read by the site and feature-line lookups.
    ''' </summary>
    Public g_oCivil3D As UiLand.AeccApplication
    Public g_oCivil3DDoc As UiLand.IAeccDocument
    Public g_oCivil3DDb As Land.IAeccDatabase

    ''' <summary>
    ''' Fills the three COM fields from ceApp.AeccCOMApp and its active document. If that
    ''' application is Nothing, it shows a message and returns False without touching the document
    ''' fields.
    ''' </summary>
    Public Function Civil3DObtained() As Boolean
        Dim g_oAcadApp As AcadApplication = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, AcadApplication)

        g_oCivil3D = CType(ceApp.AeccCOMApp, UiLand.AeccApplication)

        If g_oCivil3D Is Nothing Then
            MsgBox("Error creating appliaction exit.")
            Return (False)
        End If

        g_oCivil3DDoc = CType(g_oCivil3D.ActiveDocument, UiLand.IAeccDocument)
        g_oCivil3DDb = CType(g_oCivil3D.ActiveDocument.Database, Land.IAeccDatabase)
        Return (True)
    End Function


    ''' <summary>
    ''' Gathers the feature lines of every site into one list, in site order and then index order.
    ''' It returns Nothing, not an empty list, when no site has any. It also returns Nothing after
    ''' any exception, which is shown in a message box.
    ''' </summary>
    Public Function qF_GetAllFeatureLines() As List(Of AeccLandFeatureLine)
        Try
            Dim civSites As AeccSites = g_oCivil3DDb.Sites
            Dim civLines As AeccLandFeatureLines
            Dim civSelLines As New List(Of AeccLandFeatureLine)
            If civSites.Count > 0 Then
                For i As Integer = 0 To civSites.Count - 1
                    civLines = civSites.Item(i).FeatureLines

                    If civLines.Count > 0 Then
                        For j As Integer = 0 To civLines.Count - 1
                            civSelLines.Add(civLines.Item(j))
                        Next
                    End If

                Next
            End If

            If civSelLines.Count = 0 Then Return Nothing
            Return civSelLines
        Catch e As System.Exception
            MsgBox(e.ToString)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Maps a feature-line database object to its COM wrapper. It compares the object's handle,
    ''' written as hexadecimal text, with each COM line's Handle string. A Nothing input, a
    ''' non-feature-line object or no match gives Nothing. If several lines matched, the last one
    ''' would win.
    ''' </summary>
    Public Function qF_ConvertImpCurveOfFeatureLine2FeatureLine(ByVal obj As DBObject) As AeccLandFeatureLine
        Dim myCivilLine As AeccLandFeatureLine = Nothing
        Try
            If obj IsNot Nothing Then
                If (obj.ObjectId.ObjectClass.DxfName = "AECC_FEATURE_LINE") Then
                    ' For example, a handle value of 677 becomes "2A5". Option Compare Text makes
                    ' the later string comparison case-insensitive, so letter case in the COM
                    ' handle does not matter.
                    Dim q_ObjHandle As String = Hex(obj.Handle.Value)
                    Dim q_FeatureLines As List(Of AeccLandFeatureLine) = qF_GetAllFeatureLines()
                    If q_FeatureLines IsNot Nothing AndAlso q_FeatureLines.Count > 0 Then
                        For q_no As Integer = 0 To q_FeatureLines.Count - 1
                            If q_FeatureLines(q_no).Handle = q_ObjHandle Then
                                myCivilLine = q_FeatureLines(q_no)
                            End If
                        Next
                    End If
                    Return myCivilLine
                Else
                    Return Nothing
                End If

            Else
                Return Nothing
            End If
        Catch e As System.Exception
            MsgBox(e.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the plan direction from q_pt1 to q_pt2 in radians in [0, 2π), ignoring Z. Equal X
    ''' values are handled without the division, and identical points give 3π/2.
    ''' </summary>
    Public Function qF_GetAngle(ByVal q_pt1 As Point3d, ByVal q_pt2 As Point3d) As Double
        Dim q_res As Double = 0
        If q_pt1.X = q_pt2.X Then
            If q_pt1.Y < q_pt2.Y Then
                q_res = Math.PI / 2
            Else
                q_res = 3 * Math.PI / 2
            End If
        Else
            q_res = Math.Atan((q_pt2.Y - q_pt1.Y) / (q_pt2.X - q_pt1.X)) 'atan((Pt2y-Pt1y)/(Pt2x-Pt1x))
            ' Atan covers only (-π/2, π/2), so the quadrant is fixed by hand. Going to (-1,-1)
            ' gives π/4 + π = 5π/4, and going to (1,-1) gives -π/4 + 2π = 7π/4.
            If q_pt1.X > q_pt2.X Then
                q_res = Math.PI + q_res
            ElseIf q_res < 0 Then
                q_res = (Math.PI * 2) + q_res
            End If
        End If
        ' Adding 2π to a tiny negative angle can round to exactly 2π; this folds that back to 0.
        If q_res = 2 * Math.PI Then q_res = 0

        Return q_res
    End Function

    '/*******************************************************************
    ' * Name:    qF_Polar
    ' * Brief:    Get coordinates of a point at a certain distance and angle from a known point
    ' * OutPut:    Point3d
    ' * InPut:    Point3d q_pt,double q_angle,double q_dist
    ' *******************************************************************/
    Function qF_Polar(ByVal q_pt As Point3d, ByVal q_angle As Double, ByVal q_dist As Double) As Point3d
        ' The angle is in radians, counter-clockwise from +X, and Z is kept from q_pt. For
        ' example, (0,0,5) with angle π/2 and distance 10 gives roughly (0,10,5).
        Return New Point3d(q_pt.X + (q_dist * Math.Cos(q_angle)), q_pt.Y + (q_dist * Math.Sin(q_angle)), q_pt.Z)
    End Function

    ''' <summary>
    ''' Accepts either a COM feature line or a picked feature-line database object. The sign of the
    ''' offset picks the side. The result is added to the site of the source line.
    ''' </summary>
    Public Function qF_OffsetFeatureLine(ByVal para As Object, ByVal q_offsetValue As Double, ByVal q_FeatureLineStyle As Object) As AeccLandFeatureLine

        ' Refreshes the COM fields from the current document before the site lookup below.
        Civil3DObtained()
        Dim myCivilFeatureLine As AeccLandFeatureLine = Nothing
        If para Is Nothing Then Return Nothing
        ' The input kind is told apart by runtime class name. A COM wrapper is used as is, and an
        ' ImpCurve with DXF name AECC_FEATURE_LINE is mapped through its handle. Anything else
        ' ends the function with Nothing.
        If para.GetType.Name = "AeccLandFeatureLineClass" Then
            myCivilFeatureLine = CType(para, AeccLandFeatureLine)
        ElseIf (para.GetType.Name = "ImpCurve") Then
            If (CType(para, DBObject).ObjectId.ObjectClass.DxfName = "AECC_FEATURE_LINE") Then
                myCivilFeatureLine = Me.qF_ConvertImpCurveOfFeatureLine2FeatureLine(CType(para, DBObject))
            End If
        End If

        If myCivilFeatureLine Is Nothing Then Return Nothing

        Dim LineVertPts() As Double = myCivilFeatureLine.GetPoints(3)
        Dim LinePoints As New ArrayList()
        ' The flat array is read as X, Y, Z triples, one per vertex. For example, two vertices
        ' give six values, so the loop visits indices 0 and 3.
        For q_no As Integer = 0 To LineVertPts.Length - 1 Step 3
            ' Each entry holds the 2D point at index 0, the 3D point at index 1 and the bulge at
            ' index 2. The bulge is looked up by the vertex's coordinates.
            Dim listOneData As New ArrayList()
            Dim VertPtXYZ() As Double = {LineVertPts(q_no), LineVertPts(q_no + 1), LineVertPts(q_no + 2)}
            Dim q_VertPts As New Point3d(VertPtXYZ(0), VertPtXYZ(1), VertPtXYZ(2))
            Dim q_VertPtf2d As New Point2d(LineVertPts(q_no), LineVertPts(q_no + 1))
            listOneData.Add(q_VertPtf2d)	'0：2d点 Point2d
            listOneData.Add(q_VertPts)	'1：点 Point3
            listOneData.Add(myCivilFeatureLine.GetBulgeAtPoint(VertPtXYZ))	'2：bulge
            LinePoints.Add(listOneData)
        Next
        ' Running object snaps are switched off while entities are created. The saved value is put
        ' back when the function ends, also on an error.
        Dim q_osmode As Integer = CType(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("osmode"), Integer)
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("osmode", 0)
        Try
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' If an exception escapes, Using disposes the transaction uncommitted, so the temporary
        ' polylines and the new line are rolled back. Finally still restores osmode.
        Using myLine As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable = DirectCast(myLine.GetObject(db.BlockTableId,
                                                           OpenMode.ForRead), BlockTable)

            Dim acBlkTblRec As BlockTableRecord = DirectCast(myLine.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                          OpenMode.ForWrite), BlockTableRecord)
            ' The temporary polyline reproduces the feature line's plan shape, arcs included via
            ' the bulges, because GetOffsetCurves is called on this AutoCAD curve.
            Dim polyLine As New Polyline()

            polyLine.SetDatabaseDefaults()

            For q_no As Integer = 0 To LinePoints.Count - 1
                Dim q_onedata As ArrayList = CType(LinePoints(q_no), ArrayList)
                ' Every entry built above has three items, so the bulge branch is the one taken. A
                ' two-item entry would give a straight segment.
                If q_onedata.Count = 2 Then
                    polyLine.AddVertexAt(q_no, q_onedata(0), 0, 0, 0)
                ElseIf q_onedata.Count = 3 Then
                    polyLine.AddVertexAt(q_no, q_onedata(0), q_onedata(2), 0, 0)
                End If
            Next

            acBlkTblRec.AppendEntity(polyLine)
            myLine.AddNewlyCreatedDBObject(polyLine, True)

            '进行偏移处理后的生成的一条多段线
            Dim shpPoly_offset As DBObjectCollection = polyLine.GetOffsetCurves(q_offsetValue)
            Dim q_tempEnt As Entity
            ' Each offset curve is appended to model space so it gets an ObjectId, but only the
            ' first one is turned into a feature line.
            For Each q_tempEnt In shpPoly_offset
                Dim myEnt As Entity = TryCast(q_tempEnt, Entity)
                acBlkTblRec.AppendEntity(myEnt)
                myLine.AddNewlyCreatedDBObject(q_tempEnt, True)
            Next

            ' AddFromPolyline receives the raw pointer of the first offset curve's ObjectId. The
            ' target site is the one qF_GetNoSiteByFeatureLine finds for the source line.
            Dim q_newFeatureLine As Autodesk.AECC.Interop.Land.AeccLandFeatureLine =
                g_oCivil3DDb.Sites.Item(Me.qF_GetNoSiteByFeatureLine(myCivilFeatureLine)).FeatureLines.AddFromPolyline(shpPoly_offset(0).ObjectId.OldIdPtr,
                                                                        q_FeatureLineStyle)
            ' The temporary polyline carries only 2D vertices, so elevations are taken from the
            ' source feature line.
            q_newFeatureLine.SetElevationsFromOffsetSource(CType(myCivilFeatureLine, AcadEntity))

            ' I copy that generic properties to new feature line
            q_newFeatureLine.Layer = myCivilFeatureLine.Layer
            q_newFeatureLine.Linetype = myCivilFeatureLine.Linetype
            q_newFeatureLine.LinetypeScale = myCivilFeatureLine.LinetypeScale
            q_newFeatureLine.Lineweight = myCivilFeatureLine.Lineweight
            q_newFeatureLine.Material = myCivilFeatureLine.Material
            q_newFeatureLine.TrueColor = myCivilFeatureLine.TrueColor

            '删除原始临时数据
            shpPoly_offset.Item(0).Erase()
            polyLine.Erase(True)

            ' Commits before refreshing the editor so the new line and the erasures show. Finally
            ' then restores osmode after the return.
            myLine.Commit()
            doc.Editor.UpdateScreen()
            doc.Editor.Regen()

            Return q_newFeatureLine
        End Using
        Finally
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("osmode", q_osmode)
        End Try


    End Function

    ''' <summary>
    ''' Returns the index of the site whose feature lines include one with OperFL's ObjectID,
    ''' scanning all sites. No match returns 0, the same result as a match in the first site.
    ''' </summary>
    Public Function qF_GetNoSiteByFeatureLine(ByVal OperFL As AeccLandFeatureLine) As Integer
        Dim civSites As AeccSites = g_oCivil3DDb.Sites
        Dim civLines As AeccLandFeatureLines
        Dim q_noSite As Integer = 0
        If civSites.Count > 0 Then
            For i As Integer = 0 To civSites.Count - 1
                civLines = civSites.Item(i).FeatureLines

                If civLines.Count > 0 Then
                    For j As Integer = 0 To civLines.Count - 1
                        If (civLines.Item(j).ObjectID = OperFL.ObjectID) Then
                            q_noSite = i
                        End If
                    Next
                End If

            Next
        End If

        Return q_noSite
    End Function

    ''' <summary>
    ''' Interactive check that offsets a picked feature line by ±100 from its database object and by
    ''' ±200 from its COM wrapper. This exercises both input paths of qF_OffsetFeatureLine.
    ''' </summary>
    Public Sub test()

        Me.Civil3DObtained()
        Dim myCivilCurve As DBObject = Nothing
        Dim myCivilFeatureLine As AeccLandFeatureLine = Nothing

        Dim res As PromptEntityResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(ControlChars.CrLf & "Pick Feature Line: ")
        Dim myTran As Transaction = Nothing
        If (res.Status = PromptStatus.OK) Then
            ' Only a feature-line pick opens a transaction. A cancel or any other pick leaves
            ' myTran Nothing, and the sub returns.
            If (res.ObjectId.ObjectClass.DxfName = "AECC_FEATURE_LINE") Then
                myTran = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                myCivilCurve = CType(myTran.GetObject(res.ObjectId, OpenMode.ForRead), DBObject)
                Dim Line As Curve = CType(myTran.GetObject(res.ObjectId, OpenMode.ForRead, False), Curve)
            End If
        End If

        If myTran Is Nothing Then Return

        ' Each call starts its own transaction, which nests inside myTran while the picked object
        ' stays open for read.
        Dim NewCurves As AeccLandFeatureLine = qF_OffsetFeatureLine(myCivilCurve, 100, "Standard")
        Dim NewCurves2 As AeccLandFeatureLine = qF_OffsetFeatureLine(myCivilCurve, -100, "Standard")
        If Not (myCivilCurve Is Nothing) Then
            myCivilFeatureLine = Me.qF_ConvertImpCurveOfFeatureLine2FeatureLine(myCivilCurve)
        End If

        Dim myVar As Object = Nothing
        myVar = myCivilFeatureLine

        Dim myOperFeatureLine As AeccLandFeatureLine = Nothing
        ' myVar holds the COM wrapper, so the first branch applies. The ImpCurve branch mirrors
        ' qF_OffsetFeatureLine's own input test.
        If myVar.GetType.Name = "AeccLandFeatureLineClass" Then
            myOperFeatureLine = CType(myVar, AeccLandFeatureLine)
        ElseIf (myVar.GetType.Name = "ImpCurve") Then
            If (CType(myVar, DBObject).ObjectId.ObjectClass.DxfName = "AECC_FEATURE_LINE") Then
                myOperFeatureLine = Me.qF_ConvertImpCurveOfFeatureLine2FeatureLine(myCivilCurve)
            End If
        End If

        Dim NewCurves3 As AeccLandFeatureLine = Me.qF_OffsetFeatureLine(myOperFeatureLine, 200, "Standard")
        Dim NewCurves4 As AeccLandFeatureLine = Me.qF_OffsetFeatureLine(myOperFeatureLine, -200, "Standard")
        ' Committed, not aborted, so the offsets made inside it are kept.
        myTran.Commit()
        myTran.Dispose()
    End Sub

End Class
