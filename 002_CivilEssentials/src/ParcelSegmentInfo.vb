' Merges straight, parallel parcel segments of a Civil 3D site that share an endpoint into single
' lines. It works on a list of records, each holding a segment's endpoints, direction vector and
' COM segment. FindSegmentsToJoin walks the list and asks GetParallelSegments for unignored
' parallel neighbours. It then lets GetNewStartAndEndPoints compute each combined span and flag
' both pieces. Afterwards it adds the new segments to the site through COM, and removes the
' flagged originals only if every addition succeeded.
Imports Autodesk.AutoCAD.Geometry

Public Class ParcelSegmentInfo

    ''' <summary>
    ''' GetParallelSegments skips any candidate whose Index equals the current record's, so records
    ''' with equal indices are treated as the same segment.
    ''' </summary>
    Public Property Index As Integer
    Public Property StartPoint As Point3d
    Public Property EndPoint As Point3d
    ''' <summary>
    ''' Used only for the IsParallelTo test; merging changes StartPoint and EndPoint but never
    ''' updates this vector.
    ''' </summary>
    Public Property Vector As Vector2d
    ''' <summary>
    ''' Read only by the filter that picks flagged records for the copy step when
    ''' shouldAddMultipleSegments is set.
    ''' </summary>
    Public Property IsSingleSegment As Boolean
    ''' <summary>
    ''' Set by GetNewStartAndEndPoints; flagged records are removed from the site at the end and are
    ''' left out of the copy step.
    ''' </summary>
    Public Property ShouldDelete As Boolean

    ''' <summary>
    ''' The COM segment handed to ParcelSegments.Remove when the record is flagged.
    ''' </summary>
    Public Property ParcelSeg As Autodesk.AECC.Interop.Land.AeccParcelSegment
    ''' <summary>
    ''' Set together with ShouldDelete so that a merged piece is no longer offered as a match.
    ''' </summary>
    Public Property ShouldIgnore As Boolean
    Public Property IsCurve As Boolean
    ''' <summary>
    ''' Passed to AddCurve for curve records; merged line records keep the default of zero.
    ''' </summary>
    Public Property Bulge As Double
    Public Property ParcelSegmentIndex As Integer

    ''' <summary>
    ''' Returns True when a merge was found and no addition failed. Returns False when nothing
    ''' merged, or when an add threw; in that case segments already added stay in the site and no
    ''' originals are removed.
    ''' </summary>
    Public Shared Function FindSegmentsToJoin(ByRef parcelSegmentInfos As List(Of ParcelSegmentInfo), shouldAddMultipleSegments As Boolean, ByRef siteToUseCOM As Autodesk.AECC.Interop.Land.AeccSite) As Boolean

        Dim didRemoveSegments As Boolean = False
        Dim didAddFail As Boolean = False
        Dim parcelSegmentsToAdd As New List(Of ParcelSegmentInfo)

        For Each parcelSegInfo As ParcelSegmentInfo In parcelSegmentInfos
            ' Matches are gathered once per record, before any merge in this pass changes that
            ' record's endpoints.
            Dim parcelSegmentsFound As List(Of ParcelSegmentInfo) = GetParallelSegments(parcelSegmentInfos, parcelSegInfo)

            ' Both points start at the default origin, so StartPoint equal to EndPoint means no
            ' case has filled them in yet.
            Dim parcelSegmentToAdd As New ParcelSegmentInfo()
            parcelSegmentToAdd.IsCurve = False
            For Each parcelInfoMatch As ParcelSegmentInfo In parcelSegmentsFound
                GetNewStartAndEndPoints(parcelSegmentToAdd, parcelInfoMatch, parcelSegInfo, didRemoveSegments)

                ' The flag is True while the points are still equal. Otherwise the merged span is
                ' copied onto the current record, so the next match is compared against it. For
                ' example, (0,0)-(5,0) merged with (0,0)-(-3,0) becomes (-3,0)-(5,0).
                Dim didSetNewStartAndEndPoints As Boolean = parcelSegmentToAdd.StartPoint = parcelSegmentToAdd.EndPoint
                If Not didSetNewStartAndEndPoints Then
                    parcelSegInfo.StartPoint = parcelSegmentToAdd.StartPoint
                    parcelSegInfo.EndPoint = parcelSegmentToAdd.EndPoint
                End If
            Next

            ' One merged record is kept per outer record, holding the last span computed. It is
            ' added only if a match exists and the span has nonzero length.
            Dim didAddNewSegmentToAdd As Boolean = parcelSegmentsFound.Count > 0 And parcelSegmentToAdd.StartPoint <> parcelSegmentToAdd.EndPoint
            If didAddNewSegmentToAdd Then
                parcelSegmentsToAdd.Add(parcelSegmentToAdd)
            End If
        Next

        If didRemoveSegments Then
            Dim nonGenericParcelSegmentInfos = From p In parcelSegmentInfos Where Not p.IsSingleSegment And p.ShouldDelete Select p

            If shouldAddMultipleSegments Then
                For Each mergedSegment In nonGenericParcelSegmentInfos
                    ' This query does not use mergedSegment, so every pass yields the same
                    ' unflagged records. Contains, through the direction-insensitive Equals, stops
                    ' later passes from adding copies.
                    Dim segmentsFromThisParcel = From p In parcelSegmentInfos Where Not p.ShouldDelete Select p
                    For Each segmentToCopy In segmentsFromThisParcel
                        Dim newSegment = New ParcelSegmentInfo()
                        newSegment.StartPoint = segmentToCopy.StartPoint
                        newSegment.EndPoint = segmentToCopy.EndPoint
                        newSegment.Bulge = segmentToCopy.Bulge
                        newSegment.IsCurve = segmentToCopy.IsCurve

                        Dim segmentAlreadyAdded = parcelSegmentsToAdd.Contains(newSegment)
                        If segmentAlreadyAdded Then Continue For
                        parcelSegmentsToAdd.Add(newSegment)
                    Next
                Next
            End If

            ' Only X and Y are passed, so Z is dropped. A failed add is recorded and the loop
            ' still tries the remaining records.
            For Each segmentToAdd In parcelSegmentsToAdd
                If segmentToAdd.IsCurve = False Then
                    Try
                        siteToUseCOM.ParcelSegments.AddLine(segmentToAdd.StartPoint.X, segmentToAdd.StartPoint.Y, segmentToAdd.EndPoint.X, segmentToAdd.EndPoint.Y)
                    Catch
                        didAddFail = True
                    End Try
                Else
                    Try
                        siteToUseCOM.ParcelSegments.AddCurve(segmentToAdd.StartPoint.X, segmentToAdd.StartPoint.Y, segmentToAdd.Bulge, segmentToAdd.EndPoint.X, segmentToAdd.EndPoint.Y)
                    Catch
                        didAddFail = True
                    End Try
                End If
            Next

            ' Removal runs only after all additions, and only if the site accepted every one.
            If didAddFail Then Return False
            ' Each removal is tried on its own, and a failed Remove is ignored so that the
            ' remaining ones still run.
            Dim parcelSegsToRemove = From p In parcelSegmentInfos Where p.ShouldDelete Select p
            For Each seg In parcelSegsToRemove
                Try
                    siteToUseCOM.ParcelSegments.Remove(seg.ParcelSeg)
                Catch
                End Try
            Next
        End If

        Return didRemoveSegments
    End Function

    ''' <summary>
    ''' Three endpoint pairings merge, keeping the far ends. For example, match (-3,0)-(0,0) with
    ''' current (0,0)-(5,0) gives (5,0)-(-3,0). A match whose start meets the current end fits none
    ''' of the pairings, so nothing is set or flagged.
    ''' </summary>
    Private Shared Sub GetNewStartAndEndPoints(ByRef parcelSegmentToAdd As ParcelSegmentInfo, ByRef parcelInfoMatch As ParcelSegmentInfo, ByRef parcelSegInfo As ParcelSegmentInfo, ByRef didRemoveSegments As Boolean)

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

        parcelInfoMatch.ShouldIgnore = True
        parcelInfoMatch.ShouldDelete = True
        parcelSegInfo.ShouldIgnore = True
        parcelSegInfo.ShouldDelete = True
        didRemoveSegments = True
    End Sub

    ''' <summary>
    ''' Returns records that share any endpoint with the current one, are lines, are parallel to its
    ''' Vector, have a different Index and are not ignored; the current record's own IsCurve is not
    ''' checked.
    ''' </summary>
    Private Shared Function GetParallelSegments(ByRef parcelSegmentInfos As List(Of ParcelSegmentInfo), ByRef currentSegInfo As ParcelSegmentInfo) As List(Of ParcelSegmentInfo)
        Dim currentStart As Point3d = currentSegInfo.StartPoint
        Dim currentEnd As Point3d = currentSegInfo.EndPoint
        Dim currentVector As Vector2d = currentSegInfo.Vector
        Dim currentIndex As Integer = currentSegInfo.Index
        Dim parcelSegments = (From p In parcelSegmentInfos Where (p.StartPoint = currentStart Or p.StartPoint = currentEnd Or p.EndPoint = currentEnd Or p.EndPoint = currentStart) And Not p.IsCurve And currentVector.IsParallelTo(p.Vector) And Not p.Index = currentIndex And Not p.ShouldIgnore Select p).ToList
        Return parcelSegments
    End Function

    ''' <summary>
    ''' Bulge and Index are not compared, so lines (0,0)-(5,0) and (5,0)-(0,0) are equal, while a
    ''' line and a curve over the same points are not.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        Dim p As ParcelSegmentInfo = TryCast(obj, ParcelSegmentInfo)
        If p Is Nothing Then Return False

        Dim matchesNoRotationCheck = (p.StartPoint = Me.StartPoint And p.EndPoint = Me.EndPoint) And p.IsCurve = Me.IsCurve
        If matchesNoRotationCheck Then Return True

        Dim matchesOppositeRotation = (p.StartPoint = Me.EndPoint And p.EndPoint = Me.StartPoint) And p.IsCurve = Me.IsCurve
        If matchesOppositeRotation Then Return True

        Return False
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return MyBase.GetHashCode()
    End Function


End Class
