' Removes redundant vertices from a parcel segment. The picked parcel, or its area label, is
' resolved to the parcel face, and the site that owns it is found. The segment is exploded, and
' the middle vertex of any two consecutive straight spans that are parallel is dropped. Each
' changed polyline is then added back to the site as a parcel segment, and the original is erased.
' Status returns to the caller as a ResultBuffer holding one string, and work is committed in one
' transaction. The private helpers gather per-element data from parcel loops through the COM API
' and build a point list in a ResultBuffer.
Imports System.Net
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Microsoft.Office.Interop
Imports Microsoft.Win32


Public Class ParcelSegmentOptimizer
    ''' <summary>
    ''' parcelObjId is ByRef, so a caller that passed a label id gets back the parcel face id. The
    ''' early returns leave the Using block without Commit, so the transaction is aborted and the
    ''' drawing is unchanged.
    ''' </summary>
    Public Shared Function OptimizeParcel(ByRef parcelObjId As ObjectId, ByRef parcelSegObjId As ObjectId, ByVal isFirstRun As Boolean) As ResultBuffer
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim rb As New ResultBuffer
        Dim civdoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable = TryCast(acTrans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim acBlkTblRec As BlockTableRecord = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            ' An area label is swapped for the parcel face it labels; any other class except a
            ' face is rejected.
            If parcelObjId.ObjectClass.Name.ToUpper = "AECCDBPARCELFACELABEL" Then
                Dim paObj As Autodesk.Civil.DatabaseServices.ParcelAreaLabel = TryCast(parcelObjId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ParcelAreaLabel)
                parcelObjId = paObj.FeatureId
            ElseIf parcelObjId.ObjectClass.Name.ToUpper <> "AECCDBFACE" Then
                rb.Add(New TypedValue(5005, "Parcel not selected."))
                Return rb
            End If
            Dim site As AeccSite
            ' Takes the first site whose parcel ids include the parcel, keeping its COM object
            ' because new segments are added through the COM API.
            For Each siteId As ObjectId In civdoc.GetSiteIds()
                Dim siteObj As Autodesk.Civil.DatabaseServices.Site = siteId.GetObject(OpenMode.ForRead)
                If siteObj.GetParcelIds.Contains(parcelObjId) Then
                    site = siteObj.AcadObject
                    Exit For
                End If
            Next
            If parcelSegObjId.ObjectClass.Name.ToUpper = "AECCDBLOTLINE" Then
                Dim poly As Autodesk.Civil.DatabaseServices.ParcelSegment = TryCast(parcelSegObjId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.ParcelSegment)
                Dim polyCOM As Object = poly.AcadObject
                Dim ents As New DBObjectCollection
                ' Explode fills ents with new entities not yet in the database. Changed ones are
                ' appended below, and the rest are disposed at the end of each pass.
                poly.Explode(ents)
                For Each ent As Entity In ents
                    Dim isDirty As Boolean = False
                    If TypeOf ent Is Polyline Then
                        Dim polyls As Polyline = TryCast(ent, Polyline)
                        Dim badVertices As New List(Of Integer)
                        ' Stops at NumberOfVertices - 3 so that i + 2 is still a valid vertex.
                        ' With 4 vertices, i runs 0 and 1, testing vertices 1 and 2; with fewer
                        ' than 3 vertices the loop does not run.
                        For i = 0 To polyls.NumberOfVertices - 3
                            Dim segBulge1 As Double = polyls.GetBulgeAt(i)
                            Dim segBulge2 As Double = polyls.GetBulgeAt(i + 1)
                            ' Arcs are skipped: only a vertex between two straight spans (bulge 0)
                            ' can be dropped.
                            If segBulge1 = 0 And segBulge2 = 0 Then
                                Dim ptBase As Point2d = polyls.GetPoint2dAt(i)
                                Dim v1 As Vector2d = ptBase.GetVectorTo(polyls.GetPoint2dAt(i + 1))
                                ptBase = polyls.GetPoint2dAt(i + 1)
                                Dim v2 As Vector2d = ptBase.GetVectorTo(polyls.GetPoint2dAt(i + 2))
                                If v1.IsParallelTo(v2) Then
                                    badVertices.Add(i + 1)
                                End If
                            End If
                        Next
                        ' Removing from the highest index down keeps the remaining indices valid.
                        ' For bad vertices {1, 3}, removing 1 first would shift the old vertex 3
                        ' to index 2.
                        badVertices = ReverseIntegerOrder(badVertices)
                        For Each vertex As Integer In badVertices
                            isDirty = True
                            polyls.RemoveVertexAt(vertex)
                        Next
                        ' Only modified polylines become database objects and new parcel segments.
                        If isDirty Then
                            acBlkTblRec.AppendEntity(polyls)
                            acTrans.AddNewlyCreatedDBObject(polyls, True)
                            Dim ent2 As AcadEntity = TryCast(polyls.AcadObject, AcadEntity)
                            site.ParcelSegments.AddFromEntity(ent2, True)
                            ' Several exploded pieces may be dirty, so the IsErased check keeps
                            ' the original segment from being erased twice.
                            If Not poly.IsErased Then poly.Erase()
                        End If
                    End If
                    ' Entities that stayed out of the database are disposed here; appended ones
                    ' are now owned by the database.
                    If Not isDirty Then ent.Dispose()
                Next
            Else
                rb.Add(New TypedValue(5005, "Parcel segement not selected."))
                Return rb
            End If
            acTrans.Commit()
            rb.Add(New TypedValue(5005, "Done."))
            Return rb
        End Using
    End Function
    ''' <summary>
    ''' Returns a new list sorted in descending order; the input list is not reordered.
    ''' </summary>
    Private Shared Function ReverseIntegerOrder(ByRef verts As List(Of Integer)) As List(Of Integer)
        Dim result As List(Of Integer) = verts.OrderByDescending(Function(x) x).ToList()
        Return result
    End Function
    ''' <summary>
    ''' Walks every loop of the parcel and records each line element in parcelSegmentInfos, with
    ''' Index set to its position in that list. Elements whose property reads throw are skipped. For
    ''' an element whose parcel segment has more than one element, that segment's elements are
    ''' gathered under one shared ParcelSegmentIndex, and RemoveUnneededPIs runs on it. Returns True
    ''' if any such multi-element segment was met.
    ''' </summary>
    Private Shared Function GetParcelLoopInformation(ByRef parcelToOptimize As AeccParcel, ByRef parcelSegmentInfos As List(Of ParcelSegmentInfo), ByRef siteToUseCOM As AeccSite) As Boolean
        Dim parcelSegmentIndex As Integer = 0
        Dim parcSegs As New List(Of ParcelSegmentInfo)
        Dim hasMultiples As Boolean = False
        For Each parcelLoop As AeccParcelLoop In parcelToOptimize.ParcelLoops
            For Each parcEl As AeccParcelSegmentElement In parcelLoop
                If TypeOf parcEl Is AeccParcelSegmentLine Then
                    Dim SegLine As AeccParcelSegmentLine = CType(parcEl, AeccParcelSegmentLine)
                    Dim segInfo As New ParcelSegmentInfo
                    Try
                        segInfo.Index = parcelSegmentInfos.Count
                        segInfo.StartPoint = New Point3d(SegLine.StartX, SegLine.StartY, SegLine.StartZ)
                        segInfo.EndPoint = New Point3d(SegLine.EndX, SegLine.EndY, SegLine.EndZ)
                        segInfo.Vector = SegLine.GetVector2d
                        segInfo.IsSingleSegment = parcEl.ParcelSegment.Count = 1
                        segInfo.ShouldDelete = False
                        segInfo.ParcelSeg = SegLine.ParcelSegment
                        segInfo.ShouldIgnore = False
                        segInfo.IsCurve = False
                    Catch
                        Continue For
                    End Try
                    If parcEl.ParcelSegment.Count > 1 And parcSegs.Contains(segInfo) = False AndAlso parcSegs.Contains(segInfo) = False Then
                        Dim segsToAdd As New List(Of ParcelSegmentInfo)
                        GetParcelSegments(parcEl.ParcelSegment, segsToAdd, parcelSegmentIndex)
                        ' Each multi-element segment gets its own number: the first gets 0 and the
                        ' next gets 1.
                        parcelSegmentIndex += 1
                        RemoveUnneededPIs(parcEl.ParcelSegment, siteToUseCOM)
                        hasMultiples = True
                        parcSegs.AddRange(segsToAdd)
                    End If
                    parcelSegmentInfos.Add(segInfo)
                End If
            Next
        Next
        Return hasMultiples
    End Function
    ''' <summary>
    ''' Records every element of the segment, storing a vector for lines and a bulge for curves.
    ''' Entries are marked ShouldIgnore and tagged with the given segment number, and an entry is
    ''' not added when Contains already finds it in the list.
    ''' </summary>
    Private Shared Sub GetParcelSegments(ByRef parcSegments As AeccParcelSegment, ByRef parcelSegmentInfos As List(Of ParcelSegmentInfo), ByRef parcelSegmentIndex As Integer)
        For Each parcEl As AeccParcelSegmentElement In parcSegments
            Dim segInfo As New ParcelSegmentInfo
            segInfo.Index = parcelSegmentInfos.Count
            segInfo.StartPoint = New Point3d(parcEl.StartX, parcEl.StartY, parcEl.StartZ)
            segInfo.EndPoint = New Point3d(parcEl.EndX, parcEl.EndY, parcEl.EndZ)
            segInfo.IsSingleSegment = parcEl.ParcelSegment.Count = 1
            segInfo.ShouldDelete = False
            segInfo.ParcelSeg = parcEl.ParcelSegment
            segInfo.ShouldIgnore = True
            segInfo.ParcelSegmentIndex = parcelSegmentIndex
            If TypeOf parcEl Is AeccParcelSegmentLine Then
                segInfo.IsCurve = False
                segInfo.Vector = CType(parcEl, AeccParcelSegmentLine).GetVector2d
            Else
                segInfo.IsCurve = True
                segInfo.Bulge = CType(parcEl, AeccParcelSegmentCurve).Bulge
            End If
            If parcelSegmentInfos.Contains(segInfo) = False Then
                parcelSegmentInfos.Add(segInfo)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds each point at most once, both to deletePts and to the buffer. The buffer is created on
    ''' first use with a "PIDeleteList" string and a list-begin marker (5016), then each point
    ''' follows as a 3D point value (5009). rbuffer is ByRef, so the caller receives the buffer
    ''' created here.
    ''' </summary>
    Private Shared Sub DeletePIPoint(pt As Point3d, ByRef deletePts As List(Of Point3d), ByRef rbuffer As ResultBuffer)
        If deletePts.Contains(pt) Then
            Exit Sub
        End If
        deletePts.Add(pt)
        If rbuffer Is Nothing Then
            rbuffer = New ResultBuffer(New TypedValue(Convert.ToInt32(5005), "PIDeleteList"))
            rbuffer.Add(New TypedValue(5016))
        End If
        rbuffer.Add(New TypedValue(5009, pt))
    End Sub
End Class
