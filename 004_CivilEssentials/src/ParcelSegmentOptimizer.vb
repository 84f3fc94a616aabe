' Removes redundant vertices from a picked parcel segment and rebuilds it. OptimizeParcel resolves
' the picked parcel (or its area label) and the site that holds it. It explodes the segment and
' drops each interior vertex that sits between two straight, parallel sub-segments. It then
' recreates the segment from the trimmed polyline through the site's COM object and erases the
' original. Option Compare Text makes string comparisons here case-insensitive.
Option Compare Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports AECC = Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices

Public Class ParcelSegmentOptimizer
    ''' <summary>
    ''' Both ids are ByRef, so when an area label is picked the caller gets back the parcel it
    ''' labels. Returns a buffer holding one text entry: an error message, or "Done." after commit.
    ''' </summary>
    Public Shared Function OptimizeParcel(ByRef parcelObjId As ObjectId, ByRef parcelSegObjId As ObjectId, isFirstRun As Boolean) As ResultBuffer
        Dim adoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = adoc.Database
        Dim rBuff As New ResultBuffer
        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim ptsToRemove As List(Of Integer)
        Dim siteCom As AeccSite
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = TryCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim ms As BlockTableRecord = TryCast(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            ' A picked area label is resolved to its parcel through FeatureId; anything else that
            ' is not a parcel face ends the command.
            If parcelObjId.ObjectClass.Name.ToUpper = "AECCDBPARCELFACELABEL" Then
                Dim label As AECC.ParcelAreaLabel = TryCast(parcelObjId.GetObject(OpenMode.ForRead), AECC.ParcelAreaLabel)
                parcelObjId = label.FeatureId
            ElseIf Not parcelObjId.ObjectClass.Name.ToUpper = "AECCDBFACE" Then
                ' Returning before Commit lets the Using block dispose the transaction
                ' uncommitted, so nothing is written.
                rBuff.Add(New TypedValue(5005, "Parcel not selected."))
                Return rBuff
            End If
            ' The first site whose parcel ids include the parcel supplies the COM object that
            ' later creates the replacement segment.
            For Each id As ObjectId In civDoc.GetSiteIds()
                Dim site As AECC.Site = id.GetObject(OpenMode.ForRead)
                If site.GetParcelIds.Contains(parcelObjId) Then
                    siteCom = site.AcadObject
                    Exit For
                End If
            Next
            If parcelSegObjId.ObjectClass.Name.ToUpper = "AECCDBLOTLINE" Then
                Dim PSeg As AECC.ParcelSegment = TryCast(parcelSegObjId.GetObject(OpenMode.ForWrite), AECC.ParcelSegment)
                Dim pSegCom = PSeg.AcadObject
                Dim DBObjects As New DBObjectCollection
                ' Explode yields new entities outside the database; each one is either appended to
                ' model space below or disposed.
                PSeg.Explode(DBObjects)
                For Each ent As Entity In DBObjects
                    Dim AddedVertex As Boolean = False
                    If TypeOf ent Is Polyline Then
                        Dim poly As Polyline = TryCast(ent, Polyline)
                        ptsToRemove = New List(Of Integer)
                        ' Checks each run of three vertices i, i+1, i+2, and the loop does not run
                        ' with fewer than three. Zero bulges mean both sub-segments are straight,
                        ' so parallel vectors mark i+1 for removal. For example,
                        ' (0,0),(5,0),(10,0),(10,5) gives (5,0),(5,0) at i=0, marking vertex 1,
                        ' while (5,0),(0,5) at i=1 marks nothing.
                        For i = 0 To poly.NumberOfVertices - 3
                            Dim bulge As Double = poly.GetBulgeAt(i)
                            Dim bulgeNext As Double = poly.GetBulgeAt(i + 1)
                            If bulge = 0 And bulgeNext = 0 Then
                                Dim vector As Vector2d = poly.GetPoint2dAt(i).GetVectorTo(poly.GetPoint2dAt(i + 1))
                                Dim nextVector As Vector2d = poly.GetPoint2dAt(i + 1).GetVectorTo(poly.GetPoint2dAt(i + 2))
                                If vector.IsParallelTo(nextVector) Then

                                    ptsToRemove.Add(i + 1)
                                End If
                            End If

                        Next
                        ' Removing from the highest index down keeps lower indices pointing at the
                        ' same vertices; marks 1,2 are removed as 2 then 1.
                        ptsToRemove = ReverseIntegerOrder(ptsToRemove)

                        For Each vert In ptsToRemove
                            AddedVertex = True
                            poly.RemoveVertexAt(vert)
                        Next
                        ' The IsErased check stops a second trimmed polyline from the same explode
                        ' from erasing the original twice.
                        If AddedVertex Then
                            ms.AppendEntity(poly)
                            trans.AddNewlyCreatedDBObject(poly, True)
                            Dim comSeg As AcadEntity = TryCast(poly.AcadObject, AcadEntity)
                            siteCom.ParcelSegments.AddFromEntity(comSeg, True)
                            If Not PSeg.IsErased Then PSeg.Erase()
                        End If
                    End If
                    ' Exploded pieces that were not added to the database are disposed here.
                    If Not AddedVertex Then ent.Dispose()
                Next
            Else
                rBuff.Add(New TypedValue(5005, "Parcel segement not selected."))
                Return rBuff
            End If

            trans.Commit()
            rBuff.Add(New TypedValue(5005, "Done."))
            Return rBuff
        End Using
    End Function
    ''' <summary>
    ''' Returns a new descending list and leaves the input order unchanged.
    ''' </summary>
    Private Shared Function ReverseIntegerOrder(ByRef verts As List(Of Integer)) As List(Of Integer)
        Return verts.OrderByDescending(Function(x) x).ToList()
    End Function
    ''' <summary>
    ''' Builds one ParcelSegmentInfo for each line element of each parcel loop, with Index taken
    ''' from the list count before adding. When an element's segment has several elements, all of
    ''' them are gathered under a shared group index and RemoveUnneededPIs runs on that segment. The
    ''' function then returns True.
    ''' </summary>
    Private Shared Function GetParcelLoopInformation(ByRef parcelToOptimize As AeccParcel, ByRef parcelSegmentInfos As List(Of ParcelSegmentInfo), ByRef siteToUseCOM As AeccSite) As Boolean
        Dim parcSegmentIndex As Integer = 0
        Dim parcSegInfoTemp As New List(Of ParcelSegmentInfo)
        Dim hasCurves As Boolean = False
        For Each vParcelLoop As AeccParcelLoop In parcelToOptimize.ParcelLoops
            For Each parcSeg As AeccParcelSegmentElement In vParcelLoop
                If TypeOf parcSeg Is AeccParcelSegmentLine Then
                    Dim parSegLine As AeccParcelSegmentLine = CType(parcSeg, AeccParcelSegmentLine)
                    Dim parcSegInfo As New ParcelSegmentInfo
                    ' If reading any element property throws, that element is skipped and gets no
                    ' entry.
                    Try
                        parcSegInfo.Index = parcelSegmentInfos.Count
                        parcSegInfo.StartPoint = New Point3d(parSegLine.StartX, parSegLine.StartY, parSegLine.StartZ)
                        parcSegInfo.EndPoint = New Point3d(parSegLine.EndX, parSegLine.EndY, parSegLine.EndZ)
                        parcSegInfo.Vector = parSegLine.GetVector2d
                        parcSegInfo.IsSingleSegment = parcSeg.ParcelSegment.Count = 1
                        parcSegInfo.ShouldDelete = False
                        parcSegInfo.ParcelSeg = parSegLine.ParcelSegment
                        parcSegInfo.ShouldIgnore = False
                        parcSegInfo.IsCurve = False
                    Catch
                        Continue For
                    End Try
                    'check if this segment is part of a loop of segements.  if so it will need to be processed differently
                    'as there are two segment vectors for most of the points in the loops.
                    If parcSeg.ParcelSegment.Count > 1 And Not parcSegInfoTemp.Contains(parcSegInfo) AndAlso
                    Not parcSegInfoTemp.Contains(parcSegInfo) Then
                        Dim parcSegments As New List(Of ParcelSegmentInfo)
                        GetParcelSegments(parcSeg.ParcelSegment, parcSegments, parcSegmentIndex)
                        parcSegmentIndex += 1
                        parcSeg.ParcelSegment.RemoveUnneededPIs(siteToUseCOM)
                        hasCurves = True
                        parcSegInfoTemp.AddRange(parcSegments)
                    End If
                    parcelSegmentInfos.Add(parcSegInfo)

                End If
            Next
        Next
        Return hasCurves
    End Function
    ''' <summary>
    ''' Records every element of one multi-element segment with ShouldIgnore set and the caller's
    ''' group index. Lines get their 2D vector and curves their bulge. An entry already present by
    ''' ParcelSegmentInfo's equality is not added again.
    ''' </summary>
    Private Shared Sub GetParcelSegments(ByRef parcSegments As AeccParcelSegment, ByRef parcelSegmentInfos As List(Of ParcelSegmentInfo), ByRef parcelSegmentIndex As Integer)
        For Each parcSeg As AeccParcelSegmentElement In parcSegments
            Dim parcSegInfo As New ParcelSegmentInfo
            parcSegInfo.Index = parcelSegmentInfos.Count
            parcSegInfo.StartPoint = New Point3d(parcSeg.StartX, parcSeg.StartY, parcSeg.StartZ)
            parcSegInfo.EndPoint = New Point3d(parcSeg.EndX, parcSeg.EndY, parcSeg.EndZ)
            parcSegInfo.IsSingleSegment = parcSeg.ParcelSegment.Count = 1
            parcSegInfo.ShouldDelete = False

            parcSegInfo.ParcelSeg = parcSeg.ParcelSegment
            parcSegInfo.ShouldIgnore = True
            parcSegInfo.ParcelSegmentIndex = parcelSegmentIndex
            If TypeOf parcSeg Is AeccParcelSegmentLine Then
                parcSegInfo.IsCurve = False
                parcSegInfo.Vector = CType(parcSeg, AeccParcelSegmentLine).GetVector2d
            Else
                parcSegInfo.IsCurve = True
                parcSegInfo.Bulge = CType(parcSeg, AeccParcelSegmentCurve).Bulge
            End If
            If Not parcelSegmentInfos.Contains(parcSegInfo) Then
                parcelSegmentInfos.Add(parcSegInfo)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Each point is added only once. The buffer is created on the first new point, starting with
    ''' the text "PIDeleteList" and a list start, and ByRef hands it back to the caller.
    ''' </summary>
    Private Shared Sub DeletePIPoint(pt As Point3d, ByRef deletePts As List(Of Point3d), ByRef rbuffer As ResultBuffer)
        If Not deletePts.Contains(pt) Then
            deletePts.Add(pt)
            If rbuffer Is Nothing Then
                rbuffer = New ResultBuffer(New TypedValue() {New TypedValue(Convert.ToInt32(LispDataType.Text), "PIDeleteList")})
                rbuffer.Add(New TypedValue(LispDataType.ListBegin))
            End If
            rbuffer.Add(New TypedValue(LispDataType.Point3d, pt))
        End If

    End Sub
End Class
