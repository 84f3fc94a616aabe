' Simplifies a picked Civil 3D parcel segment by removing interior vertices that join two parallel
' straight spans. The simplified polyline replaces the original segment in the parcel's site.
' OptimizeParcel accepts either a parcel area label or a parcel face, then finds the site that
' owns the parcel. It explodes the picked lot line and rebuilds it inside one transaction. It
' reports back to the Lisp caller through a ResultBuffer holding one text message. The private
' helpers use the COM land API instead: GetParcelLoopInformation walks a parcel's loops and calls
' GetParcelSegments for segments made of several elements, and DeletePIPoint gathers distinct
' points into a lazily created result buffer.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AECC.Interop.Land

Public Class ParcelSegmentOptimizer
    ''' <summary>
    ''' parcelObjId is ByRef, so when a label is picked the caller's id is replaced with the
    ''' parcel's feature id. Each early return leaves the Using block without Commit, so the
    ''' transaction is disposed and its changes are not kept.
    ''' </summary>
    Public Shared Function OptimizeParcel(ByRef parcelObjId As ObjectId, ByRef parcelSegObjId As ObjectId, isFirstRun As Boolean) As ResultBuffer
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database

        Dim rBuffer As New ResultBuffer

        Dim site As Autodesk.Civil.DatabaseServices.Site
        Dim siteToUseCOM As AeccSite

        Dim civDoc = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = TryCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim btr As BlockTableRecord = TryCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

            ' The class-name test is done on the upper-cased DXF class name. A label is resolved
            ' to its parcel, a face is used as is, and any other object ends the call with a
            ' message.
            If parcelObjId.ObjectClass.Name.ToUpper = "AECCDBPARCELFACELABEL" Then
                Dim parcelLabel = TryCast(parcelObjId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ParcelAreaLabel)
                parcelObjId = parcelLabel.FeatureId
            ElseIf parcelObjId.ObjectClass.Name.ToUpper = "AECCDBFACE" Then
            Else
                rBuffer.Add(New TypedValue(LispDataType.Text, "Parcel not selected."))
                Return rBuffer
            End If

            ' The first site whose parcel ids include the resolved parcel is used. Both its
            ' managed and its COM forms are kept, because the new segment is added through COM.
            For Each item In civDoc.GetSiteIds
                Dim civSiteId = CType(item, ObjectId)
                Dim civSite = CType(civSiteId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Site)
                If civSite.GetParcelIds.Contains(parcelObjId) Then
                    site = civSite
                    siteToUseCOM = CType(civSite.AcadObject, AeccSite)
                    Exit For
                End If
            Next

            If parcelSegObjId.ObjectClass.Name.ToUpper = "AECCDBLOTLINE" Then
                ' The segment is opened for write because it is erased once a simplified polyline
                ' has been added in its place.
                Dim parcSeg = TryCast(parcelSegObjId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.ParcelSegment)
                Dim parcSegCom = TryCast(parcSeg.AcadObject, AeccParcelSegment)

                ' Explode fills objColl with new entities that are not yet in the database. Each
                ' one is either appended to model space or disposed below.
                Dim objColl As New DBObjectCollection

                'get explode seg
                parcSeg.Explode(objColl)

                For Each ent As Entity In objColl
                    Dim segAdded As Boolean = False
                    If TypeOf ent Is Polyline Then
                        Dim pline = TryCast(ent, Polyline)

                        Dim verticesToRemove As New List(Of Integer)
                        ' The loop stops at NumberOfVertices - 3 so that vert + 2 is always a
                        ' valid index; a polyline with fewer than three vertices is left alone.
                        ' Both bulges must be zero so that both spans are straight. For example,
                        ' with vertices (0,0), (5,0) and (10,0), both vectors are (5,0), so vertex
                        ' 1 is marked.
                        For vert = 0 To pline.NumberOfVertices - 3
                            Dim bulge = pline.GetBulgeAt(vert)
                            Dim nextBulge = pline.GetBulgeAt(vert + 1)

                            If bulge = 0.0 And nextBulge = 0.0 Then
                                Dim vec2d1 = pline.GetPoint2dAt(vert).GetVectorTo(pline.GetPoint2dAt(vert + 1))
                                Dim vec2d2 = pline.GetPoint2dAt(vert + 1).GetVectorTo(pline.GetPoint2dAt(vert + 2))
                                If vec2d1.IsParallelTo(vec2d2) Then
                                    verticesToRemove.Add(vert + 1)
                                End If
                            End If
                        Next

                        ' Vertices are removed from the highest index down, so each removal does
                        ' not shift the indices still waiting. For marks [1,3], vertex 3 goes
                        ' first, and then vertex 1 is still at index 1.
                        verticesToRemove = ReverseIntegerOrder(verticesToRemove)
                        'do vertex deletion
                        For Each vertex In verticesToRemove
                            'remove vert
                            segAdded = True
                            pline.RemoveVertexAt(vertex)
                        Next

                        ' segAdded becomes true only when at least one vertex was removed, so an
                        ' unchanged polyline never replaces the segment.
                        If segAdded Then


                            'add to btr
                            btr.AppendEntity(pline)
                            ' Registering the polyline with the transaction makes the commit keep
                            ' it, and the database then owns it.
                            tr.AddNewlyCreatedDBObject(pline, True)

                            'add  to site
                            Dim plineCom = TryCast(pline.AcadObject, Autodesk.AutoCAD.Interop.Common.AcadEntity)
                            ' The COM site builds a parcel segment from the polyline. The original
                            ' segment is erased only once, even if several exploded polylines were
                            ' simplified.
                            siteToUseCOM.ParcelSegments.AddFromEntity(plineCom, True)

                            'Erase original
                            If Not parcSeg.IsErased Then parcSeg.Erase()
                        End If
                    End If
                    ' Exploded entities that were not appended belong to no database, so they are
                    ' disposed here.
                    If Not segAdded Then ent.Dispose()
                Next
            Else
                rBuffer.Add(New TypedValue(LispDataType.Text, "Parcel segement not selected."))
                Return rBuffer
            End If

            ' Commit is reached only after both ids were accepted.
            tr.Commit()
            rBuffer.Add(New TypedValue(LispDataType.Text, "Done."))

            Return rBuffer
        End Using
    End Function

    ''' <summary>
    ''' The list is sorted into a new descending list and the input is left unchanged, so [1,3]
    ''' gives [3,1].
    ''' </summary>
    Private Shared Function ReverseIntegerOrder(ByRef verts As List(Of Integer)) As List(Of Integer)
        Return (From x In verts Order By x Descending Select x).ToList
    End Function

    ''' <summary>
    ''' Only line elements of each loop are recorded, and Index is the record's position in
    ''' parcelSegmentInfos. If reading a line's data throws, that element is skipped. When the
    ''' parent segment has more than one element, its children are collected, tagged with a running
    ''' parcelSegmentIndex, and its unneeded PIs are removed. The result is True if any segment had
    ''' PIs removed.
    ''' </summary>
    Private Shared Function GetParcelLoopInformation(ByRef parcelToOptimize As Autodesk.AECC.Interop.Land.AeccParcel,
                                               ByRef parcelSegmentInfos As List(Of ParcelSegmentInfo),
                                               ByRef siteToUseCOM As AeccSite) As Boolean

        Dim parcelSegmentIndex As Integer = 0
        Dim completedParcelSegments As New List(Of ParcelSegmentInfo)
        Dim removedPIS As Boolean = False

        For Each parcelLoop As AeccParcelLoop In parcelToOptimize.ParcelLoops
            For Each parcSegBoundary As AeccParcelSegmentElement In parcelLoop
                If TypeOf parcSegBoundary Is AeccParcelSegmentLine Then
                    Dim parcSegLine = CType(parcSegBoundary, AeccParcelSegmentLine)
                    Dim newInfo As New ParcelSegmentInfo
                    Try
                        With newInfo
                            .Index = parcelSegmentInfos.Count
                            .StartPoint = New Point3d(parcSegLine.StartX, parcSegLine.StartY, parcSegLine.StartZ)
                            .EndPoint = New Point3d(parcSegLine.EndX, parcSegLine.EndY, parcSegLine.EndZ)
                            .Vector = parcSegLine.GetVector2d
                            .IsSingleSegment = (parcSegBoundary.ParcelSegment.Count = 1)
                            .ShouldDelete = False
                            .ParcelSeg = parcSegLine.ParcelSegment
                            .ShouldIgnore = False
                            .IsCurve = False
                        End With
                    Catch
                        Continue For
                    End Try

                    If parcSegBoundary.ParcelSegment.Count > 1 And Not completedParcelSegments.Contains(newInfo) Then
                        If Not completedParcelSegments.Contains(newInfo) Then
                            Dim childParcelSegs As New List(Of ParcelSegmentInfo)
                            GetParcelSegments(parcSegBoundary.ParcelSegment, childParcelSegs, parcelSegmentIndex)
                            parcelSegmentIndex += 1
                            parcSegBoundary.ParcelSegment.RemoveUnneededPIs(siteToUseCOM)
                            removedPIS = True
                            completedParcelSegments.AddRange(childParcelSegs)
                        End If
                    End If
                    parcelSegmentInfos.Add(newInfo)
                Else
                    Continue For
                End If
            Next
        Next

        Return removedPIS
    End Function

    ''' <summary>
    ''' Each element becomes a record with ShouldIgnore set to True, and all children of one segment
    ''' share the caller's parcelSegmentIndex. Lines store their 2D vector and curves their bulge,
    ''' so each record has only one of the two. Records already in the list are not added again.
    ''' </summary>
    Private Shared Sub GetParcelSegments(ByRef parcSegments As AeccParcelSegment,
                                         ByRef parcelSegmentInfos As List(Of ParcelSegmentInfo),
                                         ByRef parcelSegmentIndex As Integer)

        For Each parcSeg As AeccParcelSegmentElement In parcSegments
            Dim newInfo As New ParcelSegmentInfo
            With newInfo
                .Index = parcelSegmentInfos.Count
                .StartPoint = New Point3d(parcSeg.StartX, parcSeg.StartY, parcSeg.StartZ)
                .EndPoint = New Point3d(parcSeg.EndX, parcSeg.EndY, parcSeg.EndZ)
                .IsSingleSegment = (parcSeg.ParcelSegment.Count = 1)
                .ShouldDelete = False
                .ParcelSeg = parcSeg.ParcelSegment
                .ShouldIgnore = True
                .ParcelSegmentIndex = parcelSegmentIndex
            End With
            'get vector if line
            If TypeOf parcSeg Is AeccParcelSegmentLine Then
                newInfo.IsCurve = False
                newInfo.Vector = CType(parcSeg, AeccParcelSegmentLine).GetVector2d
            Else
                newInfo.IsCurve = True
                newInfo.Bulge = CType(parcSeg, AeccParcelSegmentCurve).Bulge
            End If

            If Not parcelSegmentInfos.Contains(newInfo) Then
                parcelSegmentInfos.Add(newInfo)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Repeated points are ignored. rbuffer is ByRef so that a buffer created here on the first
    ''' point reaches the caller. It starts with a PIDeleteList text entry and a list-begin marker,
    ''' and each later point is appended after them.
    ''' </summary>
    Private Shared Sub DeletePIPoint(pt As Point3d, ByRef deletePts As List(Of Point3d), ByRef rbuffer As ResultBuffer)
        If Not deletePts.Contains(pt) Then
            deletePts.Add(pt)
            'logging
            If rbuffer Is Nothing Then
                rbuffer = New ResultBuffer(New TypedValue(Convert.ToInt32(LispDataType.Text), "PIDeleteList"))
                rbuffer.Add(New TypedValue(LispDataType.ListBegin))
            End If
            'add point
            rbuffer.Add(New TypedValue(LispDataType.Point3d, pt))
        End If
    End Sub

End Class
