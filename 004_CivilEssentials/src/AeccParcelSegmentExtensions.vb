' Reads the elements of a Civil 3D parcel segment into ParcelSegmentInfo records and passes them
' to ParcelSegmentInfo.FindSegmentsToJoin, which decides which pieces can be merged.
' RemoveUnneededPIs is the entry point. It calls CollectSegmentInformation to build the list in
' enumeration order, then forwards the list, a True flag and the site. GetVector2d supplies the
' plan direction recorded for each line. HasEndEqual is a separate endpoint-touch test between two
' lines.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.Geometry

Module AeccParcelSegmentExtensions

    ''' <summary>
    ''' Finds segments to join and then adds them to the segmentToJoin list.
    ''' Segments to Join can come from simple segments, joining a segments to a curve, or joining a curve (and optionally a simple) to a simple
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function RemoveUnneededPIs(
                        parcelSeg As Autodesk.AECC.Interop.Land.AeccParcelSegment,
                        ByRef siteToUseCOM As Autodesk.AECC.Interop.Land.AeccSite) As Boolean
        ' The list order matches the order in which parcelSeg enumerates its elements, so list
        ' position and Index stay in step for FindSegmentsToJoin.
        Dim segInfoList As List(Of ParcelSegmentInfo) = CollectSegmentInformation(parcelSeg)
        ' The Boolean comes straight from FindSegmentsToJoin, and siteToUseCOM is forwarded ByRef,
        ' so that call may replace the caller's site reference.
        Return ParcelSegmentInfo.FindSegmentsToJoin(segInfoList, True, siteToUseCOM)
    End Function

    Private Function CollectSegmentInformation(
        ByRef parcelSeg As Autodesk.AECC.Interop.Land.AeccParcelSegment) _
        As List(Of ParcelSegmentInfo)
        Dim segmentList As New List(Of ParcelSegmentInfo)
        ' Every element that is not a line goes to the curve branch and is cast with DirectCast,
        ' so any other element type would throw InvalidCastException.
        For Each element As Autodesk.AECC.Interop.Land.AeccParcelSegmentElement In parcelSeg
            If TypeOf element Is Autodesk.AECC.Interop.Land.AeccParcelSegmentLine Then
                Dim parcelSegmentLine = DirectCast(element, Autodesk.AECC.Interop.Land.AeccParcelSegmentLine)

                Dim segInfo As New ParcelSegmentInfo
                ' Index is the record's position in the list. For example, the third element read
                ' gets Index 2, whether it is a line or a curve.
                segInfo.Index = segmentList.Count
                segInfo.StartPoint = New Point3d(parcelSegmentLine.StartX, parcelSegmentLine.StartY, parcelSegmentLine.StartZ)
                segInfo.EndPoint = New Point3d(parcelSegmentLine.EndX, parcelSegmentLine.EndY, parcelSegmentLine.EndZ)
                ' Only lines get a Vector. Curve records keep the default Vector2d, which is the
                ' zero vector.
                segInfo.Vector = parcelSegmentLine.GetVector2d
                ' True only when the owning parcel segment has exactly one element, meaning there
                ' is nothing on it to join with.
                segInfo.IsSingleSegment = element.ParcelSegment.Count = 1
                segInfo.ShouldDelete = False
                segInfo.ParcelSeg = parcelSegmentLine.ParcelSegment
                segInfo.ShouldIgnore = False
                segInfo.IsCurve = False
                segmentList.Add(segInfo)
            Else
                Dim parcelSegmentCurve = DirectCast(element, Autodesk.AECC.Interop.Land.AeccParcelSegmentCurve)

                Dim segInfo As New ParcelSegmentInfo
                segInfo.Index = segmentList.Count
                segInfo.StartPoint = New Point3d(parcelSegmentCurve.StartX, parcelSegmentCurve.StartY, parcelSegmentCurve.StartZ)
                segInfo.EndPoint = New Point3d(parcelSegmentCurve.EndX, parcelSegmentCurve.EndY, parcelSegmentCurve.EndZ)
                segInfo.IsSingleSegment = element.ParcelSegment.Count = 1
                segInfo.ShouldDelete = False
                segInfo.ParcelSeg = parcelSegmentCurve.ParcelSegment
                segInfo.ShouldIgnore = False
                segInfo.IsCurve = True
                ' Only curve records carry a Bulge. Line records leave it at its default value.
                segInfo.Bulge = parcelSegmentCurve.Bulge
                segmentList.Add(segInfo)
            End If
        Next
        Return segmentList
    End Function

    <Runtime.CompilerServices.Extension>
    Function GetVector2d(parcelSegmentLine As Autodesk.AECC.Interop.Land.AeccParcelSegmentLine) As Vector2d
        Dim startPoint2d As New Point2d(parcelSegmentLine.StartX, parcelSegmentLine.StartY)
        Dim endPoint2d As New Point2d(parcelSegmentLine.EndX, parcelSegmentLine.EndY)
        ' Z is dropped, so the vector is plan-only. For example, start (1,2,5) and end (4,6,0)
        ' give (3,4).
        Return startPoint2d.GetVectorTo(endPoint2d)
    End Function

    ''' <summary>
    ''' Tests whether one parcel segment has at least one end touching the end of another line
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Function HasEndEqual(
                         parcelSegmentLine As Autodesk.AECC.Interop.Land.AeccParcelSegmentLine,
                         otherParcelSegmentLine As Autodesk.AECC.Interop.Land.AeccParcelSegmentLine) _
                        As Boolean
        'we am comparing two line segments to see if they have
        'an end point that is equal (within a tolerance threshold)
        If (parcelSegmentLine.StartX.ApproximatelyEquals(otherParcelSegmentLine.EndX) _
            And parcelSegmentLine.StartY.ApproximatelyEquals(otherParcelSegmentLine.EndY)) _
            Or (parcelSegmentLine.StartX.ApproximatelyEquals(otherParcelSegmentLine.StartX) _
                And parcelSegmentLine.StartY.ApproximatelyEquals(otherParcelSegmentLine.StartY)) _
            Or (parcelSegmentLine.EndX.ApproximatelyEquals(otherParcelSegmentLine.EndX) _
                And parcelSegmentLine.EndY.ApproximatelyEquals(otherParcelSegmentLine.EndY)) _
            Or (parcelSegmentLine.EndX.ApproximatelyEquals(otherParcelSegmentLine.StartX) _
                And parcelSegmentLine.EndY.ApproximatelyEquals(otherParcelSegmentLine.StartY)) Then
            ' The test tries all four start/end pairings. Because And/Or do not short-circuit,
            ' every comparison runs. For example, A (0,0)-(10,0) and B (10,0)-(10,5) match on
            ' A.End and B.Start.
            Return True
        End If
        ' Lines that only cross mid-span, or whose ends are separated by more than
        ' ApproximatelyEquals allows, fall through to here.
        Return False
    End Function

End Module
