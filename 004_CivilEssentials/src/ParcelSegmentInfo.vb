Imports Autodesk
Imports Autodesk.AutoCAD

''' <summary>
''' Holds one parcel segment's geometry plus the flags used while merging touching parallel lines.
''' Index must be unique per segment, because the merge search excludes the current segment by it.
''' </summary>
Public Class ParcelSegmentInfo
    Public Property Index As Integer
    Public Property StartPoint As Geometry.Point3d
    Public Property EndPoint As Geometry.Point3d
    Public Property Vector As Geometry.Vector2d
    Public Property IsSingleSegment As Boolean
    Public Property ShouldDelete As Boolean
    Public Property ParcelSeg As AECC.Interop.Land.AeccParcelSegment
    Public Property ShouldIgnore As Boolean
    Public Property IsCurve As Boolean
    Public Property Bulge As Double
    Public Property ParcelSegmentIndex As Integer 'The index that the parcel seg has in the parcel segment list

    ''' <summary>
    ''' Reutrns true if at least 1 segment has been removed
    ''' </summary>
    Friend Shared Function FindSegmentsToJoin(ByRef parcelSegmentInfos As List(Of ParcelSegmentInfo), shouldAddMultipleSegments As Boolean, ByRef siteToUseCOM As AECC.Interop.Land.AeccSite) As Boolean
        ' Set by GetNewStartAndEndPoints. It also gates every site edit below, so when nothing
        ' merges the site is left untouched.
        Dim didRemoveSegments As Boolean = False
        Dim didAddFail As Boolean = False
        Dim segmentsToAdd As New List(Of ParcelSegmentInfo)
        ' Only the items' points and flags change here, never the list itself, so enumerating it
        ' while merging is allowed.
        For Each parcelSegInfo As ParcelSegmentInfo In parcelSegmentInfos
            'We have first match, now we need to add the exising start and end points
            'We are getting all parallel lines
            Dim parallelSegments As List(Of ParcelSegmentInfo) = GetParallelSegments(parcelSegmentInfos, parcelSegInfo)
            'Here we are trying to get the new point
            Dim parcelSegmentToAdd As New ParcelSegmentInfo
            parcelSegmentToAdd.IsCurve = False 'Curves are excluded in GetParallelSegments()
            ' The candidates were gathered before this loop, so ones marked ShouldIgnore inside it
            ' are still processed.
            For Each parallelSeg In parallelSegments
                GetNewStartAndEndPoints(parcelSegmentToAdd, parallelSeg, parcelSegInfo, didRemoveSegments)
                'Here we might alter the current segment
                If parcelSegmentToAdd.StartPoint <> parcelSegmentToAdd.EndPoint Then
                    ' A new ParcelSegmentInfo starts with equal default points, so the extent is
                    ' copied back only after a merge. Growing the current segment lets the next
                    ' candidate attach to the merged end.
                    parcelSegInfo.StartPoint = parcelSegmentToAdd.StartPoint
                    parcelSegInfo.EndPoint = parcelSegmentToAdd.EndPoint
                End If
            Next
            ' Queues only segments where at least one merge set distinct end points.
            If parallelSegments.Count > 0 And parcelSegmentToAdd.StartPoint <> parcelSegmentToAdd.EndPoint Then
                segmentsToAdd.Add(parcelSegmentToAdd)
            End If
        Next
        'If At least 1 segment has been merged then we will maybe add the new segment and delete the existing
        If didRemoveSegments Then
            ' These queries are deferred and are evaluated when enumerated, after all flags are
            ' set.
            Dim parcelSegmentInfosToDelete = From p As ParcelSegmentInfo In parcelSegmentInfos
                                       Where p.IsSingleSegment = False And p.ShouldDelete = True
                                       Select p
            If shouldAddMultipleSegments Then
                For Each parcelSegInfo As ParcelSegmentInfo In parcelSegmentInfosToDelete
                    'Note that if the user only wants to join the line ends these new segments will not be added
                    Dim segsToAdd = From p As ParcelSegmentInfo In parcelSegmentInfos
                                Where p.ShouldDelete = False
                                Select p

                    For Each seg As ParcelSegmentInfo In segsToAdd
                        Dim myParcelInfo As New ParcelSegmentInfo
                        myParcelInfo.StartPoint = seg.StartPoint
                        myParcelInfo.EndPoint = seg.EndPoint
                        myParcelInfo.Bulge = seg.Bulge
                        myParcelInfo.IsCurve = seg.IsCurve
                        ' Every segment still kept is queued for re-adding. Contains uses the
                        ' overridden Equals, so a segment already queued in either direction is
                        ' skipped.
                        If Not segmentsToAdd.Contains(myParcelInfo) Then
                            segmentsToAdd.Add(myParcelInfo)
                        End If
                    Next
                Next
            End If

            ' Only X and Y are passed to the site, so any Z on the points is dropped. A failed add
            ' is recorded, and then no segment is removed below.
            For Each parcelSegmentToAdd As ParcelSegmentInfo In segmentsToAdd
                If Not parcelSegmentToAdd.IsCurve Then
                    Try
                        Dim addedSegment = siteToUseCOM.ParcelSegments.AddLine(parcelSegmentToAdd.StartPoint.X,
                                                       parcelSegmentToAdd.StartPoint.Y,
                                                       parcelSegmentToAdd.EndPoint.X,
                                                       parcelSegmentToAdd.EndPoint.Y)
                    Catch
                        didAddFail = True
                    End Try
                Else
                    Try
                        ' Merged segments are always lines, so a curve here carries the Bulge of
                        ' an original segment.
                        Dim addedSegment = siteToUseCOM.ParcelSegments.AddCurve(parcelSegmentToAdd.StartPoint.X,
                                                                             parcelSegmentToAdd.StartPoint.Y,
                                                               parcelSegmentToAdd.Bulge,
                                                               parcelSegmentToAdd.EndPoint.X,
                                                                            parcelSegmentToAdd.EndPoint.Y)
                    Catch
                        didAddFail = True
                    End Try
                End If
            Next
            ' With a failed add no segment is removed and no merge is reported.
            If didAddFail Then Return False
            ' Removal runs after all adds and covers every segment marked for deletion, including
            ' IsSingleSegment ones that the earlier query left out.
            Dim parcelSegsToDelete = From p As ParcelSegmentInfo In parcelSegmentInfos
                                       Where p.ShouldDelete = True
                                       Select p
            For Each parcelSegInfo As ParcelSegmentInfo In parcelSegsToDelete
                Try
                    ' A failed removal leaves the segment on the site, and the function still
                    ' reports a merge.
                    siteToUseCOM.ParcelSegments.Remove(parcelSegInfo.ParcelSeg)
                Catch
                    'key has to be deleted, unknown reason, but can not be deleted
                End Try
            Next
        End If
        ' True means a merge was found and every add succeeded.
        Return didRemoveSegments
    End Function
    Private Shared Sub GetNewStartAndEndPoints(ByRef parcelSegmentToAdd As ParcelSegmentInfo, ByRef parcelInfoMatch As ParcelSegmentInfo, ByRef parcelSegInfo As ParcelSegmentInfo, ByRef didRemoveSegments As Boolean)
        ' Only these three endpoint pairings merge; any other touch exits with no flags set.
        ' Example: current (5,0)-(10,0) and match (0,0)-(5,0) meet at (5,0) by the third rule,
        ' giving (10,0)-(0,0).
        If parcelInfoMatch.StartPoint = parcelSegInfo.StartPoint Then
            parcelSegmentToAdd.StartPoint = parcelInfoMatch.EndPoint
            parcelSegmentToAdd.EndPoint = parcelSegInfo.EndPoint
        ElseIf parcelInfoMatch.EndPoint = parcelSegInfo.EndPoint Then
            parcelSegmentToAdd.StartPoint = parcelSegInfo.StartPoint
            parcelSegmentToAdd.EndPoint = parcelInfoMatch.StartPoint
        ElseIf parcelInfoMatch.EndPoint = parcelSegInfo.StartPoint Then
            parcelSegmentToAdd.StartPoint = parcelSegInfo.EndPoint
            parcelSegmentToAdd.EndPoint = parcelInfoMatch.StartPoint
        Else
            Exit Sub
        End If
        ' Both inputs are marked, so neither is offered again as a candidate and both are removed
        ' from the site.
        parcelInfoMatch.ShouldIgnore = True
        parcelInfoMatch.ShouldDelete = True

        parcelSegInfo.ShouldIgnore = True
        parcelSegInfo.ShouldDelete = True
        didRemoveSegments = True
    End Sub
    Private Shared Function GetParallelSegments(ByRef parcelSegmentInfos As List(Of ParcelSegmentInfo), ByRef currentSegInfo As ParcelSegmentInfo) As List(Of ParcelSegmentInfo)
        Dim segStart = currentSegInfo.StartPoint
        Dim segEnd = currentSegInfo.EndPoint
        Dim segVector = currentSegInfo.Vector
        Dim segIndex = currentSegInfo.Index
        ' Candidates share an end point with the current segment in any pairing, are lines, are
        ' not the current segment and are not already merged. IsParallelTo also accepts opposite
        ' directions, so reversed segments qualify.
        Dim parcelSegs = From p As ParcelSegmentInfo In parcelSegmentInfos
                         Where (p.StartPoint = segStart Or p.StartPoint = segEnd Or p.EndPoint = segEnd Or p.EndPoint = segStart) _
                                And p.IsCurve = False _
                                And segVector.IsParallelTo(p.Vector) _
                                And p.Index <> segIndex _
                                And p.ShouldIgnore = False
                         Select p
        Return parcelSegs.ToList
    End Function
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If
        Dim otherSeg As ParcelSegmentInfo = TryCast(obj, ParcelSegmentInfo)
        If otherSeg Is Nothing Then
            Return False
        Else
            ' Direction does not matter and Bulge is ignored. Only the end points and IsCurve
            ' decide equality.
            If otherSeg.StartPoint = Me.StartPoint And otherSeg.EndPoint = Me.EndPoint And otherSeg.IsCurve = Me.IsCurve Then
                Return True
            ElseIf otherSeg.StartPoint = Me.EndPoint And otherSeg.EndPoint = Me.StartPoint And otherSeg.IsCurve = Me.IsCurve Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Hash codes stay per instance, so only Equals-based lookups such as List.Contains treat
        ' two equal segments as the same.
        Return MyBase.GetHashCode()
    End Function

End Class
