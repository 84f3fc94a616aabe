' Offsets a Civil 3D feature line sideways by a distance and returns the new feature line. The
' source is resolved to a COM feature line and its plan vertices and bulges are copied into a
' temporary polyline. That polyline is offset, and the first offset curve becomes a new feature
' line in the source's site, taking the source's elevations and display properties.
' Civil3DObtained fills the three shared COM fields that the site-scanning methods read, so it
' must run before them; qF_OffsetFeatureLine calls it itself. test runs the whole path from an
' interactive pick.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports AecUiLand = Autodesk.AECC.Interop.UiLand
Imports AecLand = Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices

Public Class OffsetFeatureLine
    ''' <summary>
    ''' Shared COM handles set by Civil3DObtained and read by qF_GetAllFeatureLines,
    ''' qF_GetNoSiteByFeatureLine and qF_OffsetFeatureLine; they stay Nothing until that method
    ''' succeeds.
    ''' </summary>
    Public g_oCivil3D As AecUiLand.AeccApplication
    Public g_oCivil3DDoc As AecUiLand.IAeccDocument
    Public g_oCivil3DDb As AecLand.IAeccDatabase

    ''' <summary>
    ''' Reads the Civil 3D COM application from ceApp and, on success, caches its active document
    ''' and database. On failure it shows a message, returns False and leaves the document and
    ''' database fields unchanged.
    ''' </summary>
    Public Function Civil3DObtained() As Boolean
        Dim g_oAcad As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        g_oCivil3D = ceApp.AeccCOMApp
        If g_oCivil3D Is Nothing Then
            MsgBox("Error creating appliaction exit.")
            Return False
        Else
            g_oCivil3DDoc = g_oCivil3D.ActiveDocument
            g_oCivil3DDb = g_oCivil3D.ActiveDocument.Database
            Return True
        End If
    End Function

    ''' <summary>
    ''' Walks every site in index order and gathers all of its feature lines into one list. Callers
    ''' must test for Nothing, because an empty result and any COM error both return Nothing rather
    ''' than an empty list.
    ''' </summary>
    Public Function qF_GetAllFeatureLines() As List(Of AecLand.AeccLandFeatureLine)
        Try

            Dim g_Sites As AecLand.AeccSites = g_oCivil3DDb.Sites
            Dim g_FeatureLines As AecLand.AeccLandFeatureLines
            Dim x As Integer
            Dim y As Integer
            Dim flList As New List(Of AecLand.AeccLandFeatureLine)

            If g_Sites.Count > 0 Then
                For x = 0 To g_Sites.Count - 1
                    g_FeatureLines = g_Sites.Item(x).FeatureLines
                    If g_FeatureLines.Count > 0 Then
                        For y = 0 To g_FeatureLines.Count - 1
                            flList.Add(g_FeatureLines.Item(y))
                        Next
                    End If
                Next
            End If

            If flList.Count = 0 Then
                Return Nothing
            Else
                Return flList
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Maps a managed feature-line object to its COM counterpart by matching handle strings. It
    ''' returns Nothing for a null object, for any other DXF class, or when no handle matches.
    ''' </summary>
    Public Function qF_ConvertImpCurveOfFeatureLine2FeatureLine(obj As DBObject) As AecLand.AeccLandFeatureLine
        Dim lngHandle As String
        Dim flList As List(Of AecLand.AeccLandFeatureLine)
        Dim x As Integer
        Dim fl As AecLand.AeccLandFeatureLine = Nothing

        Try

            If obj Is Nothing Then
                Return Nothing
            End If

            If obj.ObjectId.ObjectClass.DxfName <> "AECC_FEATURE_LINE" Then
                Return Nothing
            End If

            ' Hex gives an uppercase string with no leading zeros, so a handle value of 255
            ' becomes "FF". This is the form that is compared with the COM Handle property.
            lngHandle = Hex(obj.Handle.Value)

            flList = qF_GetAllFeatureLines()

            If flList IsNot Nothing AndAlso flList.Count > 0 Then
                ' The loop does not stop at the first hit, so if several entries match, the last
                ' one is returned.
                For x = 0 To flList.Count - 1
                    If flList(x).Handle = lngHandle Then
                        fl = flList(x)
                    End If
                Next

            End If

            Return fl

        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function

    'Get the angle of two given points.
    Public Function qF_GetAngle(ByVal q_pt1 As Point3d _
                              , ByVal q_pt2 As Point3d) _
     As Double
        ' Returns the direction from the first point to the second in radians, in the range 0 to
        ' 2π. Equal X values are handled apart to avoid dividing by zero; identical points fall
        ' into the 3π/2 branch.
        Dim q_angle As Double = 0.0

        If q_pt1.X = q_pt2.X Then
            If q_pt1.Y < q_pt2.Y Then
                q_angle = Math.PI / 2
            Else
                q_angle = Math.PI * 3 / 2
            End If
        Else
            ' Atan only covers -π/2 to π/2, so the quadrant is fixed below. For example, (0,0) to
            ' (-1,-1) gives π/4 plus π, which is 5π/4. (0,0) to (1,-1) gives -π/4 plus 2π, which
            ' is 7π/4.
            q_angle = Math.Atan((q_pt2.Y - q_pt1.Y) / (q_pt2.X - q_pt1.X))

            If q_pt1.X > q_pt2.X Then
                q_angle = Math.PI + q_angle
            ElseIf q_angle < 0.0 Then
                q_angle = Math.PI * 2 + q_angle
            End If

        End If

        'To adjust angle value on X Positive
        If q_angle = Math.PI * 2 Then q_angle = 0

        Return q_angle


    End Function

    Public Function qF_Polar(ByVal q_pt As Point3d _
                           , ByVal q_angle As Double _
                           , ByVal q_dist As Double) _
     As Point3d
        ' Moves the point by the distance along the angle in the XY plane and keeps its Z. For
        ' example, (0,0,5) with an angle of π/2 and a distance of 10 gives about (0,10,5).
        Dim q_x As Double = q_pt.X + q_dist * Math.Cos(q_angle)
        Dim q_y As Double = q_pt.Y + q_dist * Math.Sin(q_angle)
        Dim q_pt2 As Point3d = New Point3d(q_x, q_y, q_pt.Z)

        Return q_pt2
    End Function

    ''' <summary>
    ''' The para argument may be a COM feature line or a managed ImpCurve of class
    ''' AECC_FEATURE_LINE, told apart by runtime type name; any other input returns Nothing. The
    ''' style argument is passed straight to AddFromPolyline.
    ''' </summary>
    Public Function qF_OffsetFeatureLine(para As Object, q_offsetValue As Double, q_FeatureLineStyle As Object) As AecLand.AeccLandFeatureLine

        Call Civil3DObtained()

        Dim oVertice() As Double
        Dim vertice As New ArrayList
        Dim q_PointList As AecLand.AeccLandFeatureLine = Nothing
        Dim new_feature_line As AecLand.AeccLandFeatureLine

        If para Is Nothing Then Return Nothing
        If para.GetType.Name = "AeccLandFeatureLineClass" Then
            q_PointList = para
        ElseIf para.GetType.Name = "ImpCurve" Then
            Dim q_oID As Autodesk.AutoCAD.DatabaseServices.ObjectId = DirectCast(para, Autodesk.AutoCAD.DatabaseServices.DBObject).ObjectId

            If q_oID.ObjectClass.DxfName = "AECC_FEATURE_LINE" Then
                q_PointList = qF_ConvertImpCurveOfFeatureLine2FeatureLine(para)
            End If
        End If

        If q_PointList Is Nothing Then Return Nothing

        ' GetPoints returns a flat array of x, y, z triples, so the loop steps by 3. For example,
        ' two vertices give six doubles, read at i = 0 and i = 3.
        oVertice = q_PointList.GetPoints(AecLand.AeccLandFeatureLinePointType.aeccLandFeatureLinePointAll)


        Dim i As Integer

        For i = 0 To oVertice.Length - 1 Step 3

            ' Each entry holds the plan point at index 0 and the bulge at index 2, which are the
            ' indices the polyline loop reads.
            Dim vertInx As New ArrayList
            Dim pt(2) As Double
            pt = {oVertice(i), oVertice(i + 1), oVertice(i + 2)}
            Dim pt2d As Point3d = New Point3d(pt(0), pt(1), pt(2))

            Dim adVertice As New Point2d(oVertice(i), oVertice(i + 1))

            vertInx.Add(adVertice)
            vertInx.Add(pt2d)
            ' Keeping the bulge lets arc segments of the feature line stay arcs in the temporary
            ' polyline.
            vertInx.Add(q_PointList.GetBulgeAtPoint(pt))
            vertice.Add(vertInx)

        Next

        Dim oldOsMode As Integer
        ' The snap mode is saved and cleared here, and restored after the transaction, also on an error.
        oldOsMode = CInt(Application.GetSystemVariable("osmode"))
        Application.SetSystemVariable("osmode", 0)
        Try

        'Get the current document and database
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database


        ' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acBlkTbl As BlockTable
            Dim acBlkTblRec As BlockTableRecord

            ' Open the Block table for read
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            ' Open the Block table record Model space for write
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                    OpenMode.ForWrite)

            'Create polyline
            Dim FL As Polyline = New Polyline()
            Dim varVertex As ArrayList

            FL.SetDatabaseDefaults()

            ' Vertices are inserted at index i in source order with zero start and end widths. The
            ' polyline is flat, and elevations are restored later from the source.
            For i = 0 To vertice.Count - 1 Step 1
                varVertex = vertice(i)

                If varVertex.Count = 2 Then
                    FL.AddVertexAt(i, varVertex(0), 0, 0, 0)
                ElseIf varVertex.Count = 3 Then
                    FL.AddVertexAt(i, varVertex(0), varVertex(2), 0, 0)
                End If

            Next

            ' Adds the polyline object to the model space and the current transaction
            acBlkTblRec.AppendEntity(FL)
            ' The polyline has to be database-resident before GetOffsetCurves, and the offset
            ' curves must be appended before their ObjectId is used below.
            acTrans.AddNewlyCreatedDBObject(FL, True)

            ' Get Offset Curve
            Dim curves As DBObjectCollection = FL.GetOffsetCurves(q_offsetValue)


            ' Add all offset curves to the modelspace and transaction manager
            For Each curve As Entity In curves

                ' Adds the curves to the modelspace and transaction manager
                acBlkTblRec.AppendEntity(curve)
                acTrans.AddNewlyCreatedDBObject(curve, True)
            Next

            'Create offset feature line
            Dim x As AecLand.AeccLandFeatureLines = g_oCivil3DDb.Sites.Item(qF_GetNoSiteByFeatureLine(q_PointList)).FeatureLines

            Dim oPL As ObjectId = curves.Item(0).ObjectId

            ' AddFromPolyline takes the native object pointer, which is obtained from the ObjectId
            ' through OldIdPtr.
            new_feature_line = x.AddFromPolyline(CType(oPL.OldIdPtr, IntPtr), q_FeatureLineStyle)
            ' The copy starts flat, so this copies elevations from the source line it was offset
            ' from.
            new_feature_line.SetElevationsFromOffsetSource(q_PointList)

            new_feature_line.Layer = q_PointList.Layer
            new_feature_line.Linetype = q_PointList.Linetype
            new_feature_line.LinetypeScale = q_PointList.LinetypeScale
            new_feature_line.Lineweight = q_PointList.Lineweight
            new_feature_line.Material = q_PointList.Material
            new_feature_line.TrueColor = q_PointList.TrueColor

            'Erase polylines
            curves.Item(0).Erase()
            FL.Erase(True)

            ' Save the new objects to the database
            acTrans.Commit()


            ' Update the display
            acDoc.Editor.UpdateScreen()
            acDoc.Editor.Regen()

        End Using
        Finally
        ' Runs even when the transaction throws; the exception then still propagates and nothing
        ' is returned.
        Application.SetSystemVariable("osmode", oldOsMode)
        End Try

        Return new_feature_line

    End Function

    ''' <summary>
    ''' Returns the index of the site whose feature lines contain a matching ObjectID, keeping the
    ''' last match. When none matches it returns 0, which cannot be told apart from the first site.
    ''' </summary>
    Public Function qF_GetNoSiteByFeatureLine(OperFL As AecLand.AeccLandFeatureLine) As Integer
        Dim Sites As AecLand.AeccSites = g_oCivil3DDb.Sites
        Dim FeaturesLines As AecLand.AeccLandFeatureLines
        Dim i As Integer
        Dim j As Integer

        Dim siteInx As Integer = 0

        'Find site of feature line
        If Sites.Count > 0 Then
            For i = 0 To Sites.Count - 1
                FeaturesLines = Sites.Item(i).FeatureLines
                If FeaturesLines.Count > 0 Then
                    For j = 0 To FeaturesLines.Count - 1
                        If FeaturesLines.Item(j).ObjectID = OperFL.ObjectID Then
                            siteInx = i
                        End If
                    Next
                End If
            Next
        End If
        Return siteInx

    End Function

    Public Sub New()
    End Sub


    ''' <summary>
    ''' Asks the user to pick a feature line and offsets it by ±100 as a managed object. It then
    ''' offsets it by ±200 as the converted COM object, all with style "Standard", while a
    ''' transaction stays open around the calls.
    ''' </summary>
    Public Sub test()
        Call Civil3DObtained()

        Dim oImpCurve As DBObject = Nothing
        Dim q_PointList As AecLand.AeccLandFeatureLine = Nothing

        'Select Feature Line by picking.
        Dim PrEntRes As PromptEntityResult = Application.DocumentManager.MdiActiveDocument.
                                      Editor.GetEntity(vbCrLf & "Pick Feature Line: ")

        Dim tr As Transaction = Nothing

        If PrEntRes.Status = PromptStatus.OK Then

            If PrEntRes.ObjectId.ObjectClass.DxfName = "AECC_FEATURE_LINE" Then
                'Create transaction
                tr = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                oImpCurve = tr.GetObject(PrEntRes.ObjectId, OpenMode.ForRead)
                Dim oCurve As Curve = tr.GetObject(PrEntRes.ObjectId, OpenMode.ForRead, False)
            End If
        End If

        ' A cancelled pick or a non-feature-line leaves tr as Nothing, so no offset is attempted.
        If tr Is Nothing Then Return

        qF_OffsetFeatureLine(oImpCurve, 100, "Standard")
        qF_OffsetFeatureLine(oImpCurve, -100, "Standard")


        If oImpCurve IsNot Nothing Then q_PointList = qF_ConvertImpCurveOfFeatureLine2FeatureLine(oImpCurve)

        Dim q_obj As Object = q_PointList
        Dim q_FL As AecLand.AeccLandFeatureLine = Nothing


        If q_obj.GetType.Name = "AeccLandFeatureLineClass" Then
            q_FL = q_obj
        ElseIf q_obj.GetType.Name = "ImpCurve" Then
            If DirectCast(q_obj, DBObject).ObjectId.ObjectClass.DxfName = "AECC_FEATURE_LINE" Then
                q_FL = qF_ConvertImpCurveOfFeatureLine2FeatureLine(oImpCurve)
            End If
        End If

        qF_OffsetFeatureLine(q_FL, 200, "Standard")
        qF_OffsetFeatureLine(q_FL, -200, "Standard")
        ' The outer transaction is committed only after all four offsets have finished.
        tr.Commit()
        tr.Dispose()

    End Sub
End Class
