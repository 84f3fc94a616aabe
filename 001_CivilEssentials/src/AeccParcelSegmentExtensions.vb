' Reads the elements of a Civil 3D parcel segment through the COM interop API into
' ParcelSegmentInfo records and hands them to ParcelSegmentInfo.FindSegmentsToJoin, which decides
' what to join on the given site. RemoveUnneededPIs is the entry point, CollectSegmentInformation
' walks the elements in order, and GetVector2d supplies each line's planar direction. HasEndEqual
' is a separate planar test for whether two line elements share an endpoint.
Imports Autodesk.AutoCAD.Geometry

Module AeccParcelSegmentExtensions

#Region "Functions"

    ''' <summary>
    ''' The result is whatever FindSegmentsToJoin returns; the site is passed through by reference
    ''' along with the collected records.
    ''' </summary>
    Public Function RemoveUnneededPIs(parcelSeg As Autodesk.AECC.Interop.Land.AeccParcelSegment, ByRef siteToUseCOM As Autodesk.AECC.Interop.Land.AeccSite) As Boolean
        'This gets a list of the important information
        '   All of the information we will need for deletion or joining.
        Dim parcelSegInfo As List(Of ParcelSegmentInfo) = CollectSegmentInformation(parcelSeg)

        'Find the segments that can be joined
        Return ParcelSegmentInfo.FindSegmentsToJoin(parcelSegInfo, True, siteToUseCOM)
    End Function

    ''' <summary>
    ''' This will find all of the pertinent segment information 
    ''' so that other functions can further process the information
    ''' to decide what should be done with it.
    ''' </summary>
    ''' <param name="parcelSeg"></param>
    Private Function CollectSegmentInformation(ByRef parcelSeg As Autodesk.AECC.Interop.Land.AeccParcelSegment) As List(Of ParcelSegmentInfo)
        ' Records are added in the segment's own element order, so each record's Index equals its
        ' zero-based position in this list.
        Dim returnList As New List(Of ParcelSegmentInfo)

        For Each parcelElement As Autodesk.AECC.Interop.Land.AeccParcelSegmentElement In parcelSeg
            ' Every element that is not a line goes to the curve branch, which records the bulge
            ' instead of a direction vector.
            If TypeOf parcelElement Is Autodesk.AECC.Interop.Land.AeccParcelSegmentLine Then
                'Cast the element so we can access the methods
                Dim elementLine As Autodesk.AECC.Interop.Land.AeccParcelSegmentLine
                elementLine = parcelElement

                Dim tSegInfo As New ParcelSegmentInfo
                tSegInfo.Index = returnList.Count
                tSegInfo.StartPoint = New Point3d(elementLine.StartX, elementLine.StartY, elementLine.StartZ)
                tSegInfo.EndPoint = New Point3d(elementLine.EndX, elementLine.EndY, elementLine.EndZ)
                ' Only line records get a Vector; curve records keep the default zero vector.
                tSegInfo.Vector = GetVector2d(elementLine)
                ' True when the segment this element belongs to holds just this one element.
                tSegInfo.IsSingleSegment = parcelElement.ParcelSegment.Count = 1
                ' The delete and ignore flags start cleared so that later processing decides them.
                tSegInfo.ShouldDelete = False
                tSegInfo.ParcelSeg = elementLine.ParcelSegment
                tSegInfo.ShouldIgnore = False
                tSegInfo.IsCurve = False

                returnList.Add(tSegInfo)
            Else
                'Cast the element so we can access the methods
                Dim elementCurve As Autodesk.AECC.Interop.Land.AeccParcelSegmentCurve
                elementCurve = parcelElement

                Dim tSegInfo As New ParcelSegmentInfo
                tSegInfo.Index = returnList.Count
                tSegInfo.StartPoint = New Point3d(elementCurve.StartX, elementCurve.StartY, elementCurve.StartZ)
                tSegInfo.EndPoint = New Point3d(elementCurve.EndX, elementCurve.EndY, elementCurve.EndZ)
                tSegInfo.IsSingleSegment = parcelElement.ParcelSegment.Count = 1
                tSegInfo.ShouldDelete = False
                tSegInfo.ParcelSeg = elementCurve.ParcelSegment
                tSegInfo.ShouldIgnore = False
                tSegInfo.IsCurve = True
                tSegInfo.Bulge = elementCurve.Bulge

                returnList.Add(tSegInfo)
            End If
        Next

        Return returnList
    End Function

    Public Function GetVector2d(parcelSegmentLine As Autodesk.AECC.Interop.Land.AeccParcelSegmentLine) As Vector2d
        'First Point
        Dim p1 As New Point2d(parcelSegmentLine.StartX, parcelSegmentLine.StartY)

        'Second Point
        Dim p2 As New Point2d(parcelSegmentLine.EndX, parcelSegmentLine.EndY)

        ' Z is dropped and start is subtracted from end, so start (1, 2) and end (4, 6) give (3,
        ' 4).
        Return p1.GetVectorTo(p2)
    End Function

    Public Function HasEndEqual(parcelSegmentLine As Autodesk.AECC.Interop.Land.AeccParcelSegmentLine, otherParcelSegmentLine As Autodesk.AECC.Interop.Land.AeccParcelSegmentLine) As Boolean
        ' And binds tighter than Or, so this is true when any of the four start/end pairings match
        ' in X and Y; Z is never compared. For example, a line ending at (5, 5) and another
        ' starting at (5, 5) match on the last pairing. VB's And/Or do not short-circuit, so every
        ' comparison runs.
        If DoubleExtensions.ApproximatelyEquals(parcelSegmentLine.StartX, otherParcelSegmentLine.EndX) And
                DoubleExtensions.ApproximatelyEquals(parcelSegmentLine.StartY, otherParcelSegmentLine.EndY) Or
                DoubleExtensions.ApproximatelyEquals(parcelSegmentLine.StartX, otherParcelSegmentLine.StartX) And
                DoubleExtensions.ApproximatelyEquals(parcelSegmentLine.StartY, otherParcelSegmentLine.StartY) Or
                DoubleExtensions.ApproximatelyEquals(parcelSegmentLine.EndX, otherParcelSegmentLine.EndX) And
                DoubleExtensions.ApproximatelyEquals(parcelSegmentLine.EndY, otherParcelSegmentLine.EndY) Or
                DoubleExtensions.ApproximatelyEquals(parcelSegmentLine.EndX, otherParcelSegmentLine.StartX) And
                DoubleExtensions.ApproximatelyEquals(parcelSegmentLine.EndY, otherParcelSegmentLine.StartY) Then

            Return True
        Else
            Return False
        End If
    End Function

#End Region

End Module
