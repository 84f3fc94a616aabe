' Stores one corridor link as a point list in drawing coordinates and a parallel list in station,
' offset, elevation form, together with its code and section station. LinkSlope reads the first
' two station-offset-elevation points. GetLinkPoints checks the drawing points against a TIN
' surface and, when any point is off the surface, adds elevations sampled along the link by
' GetPointsFromSurface. The two point lists must stay index-aligned, because the sampling maps
' sorted offset points back to drawing points by position.
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Public Class CorridorLinkData
    Private _LinkSlope As Double
    ''' <summary>
    ''' Drawing-coordinate points; item i is expected to match item i of _LinkPointsSOE.
    ''' </summary>
    Private _LinkPoints As New List(Of Point3d)
    Private _LinkPointsSOE As New List(Of Point3d) ' same level as AXIS (Station,  Offset, Elevation)
    Private _LinkCode As String
    Private _SectionStation As Double

    ''' <summary>
    ''' Rise over run from the first two SOE points, measured outward from the one with the smaller
    ''' absolute offset; fewer than two points gives 0. Example: (s, 2, 10) and (s, 5, 9.4) give run
    ''' 3, rise -0.6, slope -0.2.
    ''' </summary>
    ReadOnly Property LinkSlope As Double
        Get
            If _LinkPointsSOE.Count > 1 Then
                Dim sngYCha As Double = Math.Abs(_LinkPointsSOE(1).Y - _LinkPointsSOE(0).Y)
                Dim sngZCha As Double
                If Math.Abs(_LinkPointsSOE(1).Y) > Math.Abs(_LinkPointsSOE(0).Y) Then
                    sngZCha = _LinkPointsSOE(1).Z - _LinkPointsSOE(0).Z
                Else
                    sngZCha = _LinkPointsSOE(0).Z - _LinkPointsSOE(1).Z
                End If
                Return sngZCha / sngYCha
            Else
                Return 0
            End If
        End Get
    End Property
    Property LinkPoints() As List(Of Point3d)
        Get
            Return _LinkPoints
        End Get
        Set(ByVal value As List(Of Point3d))
            _LinkPoints = value
        End Set
    End Property
    Property LinkPointsSOE() As List(Of Point3d)
        Get
            Return _LinkPointsSOE
        End Get
        Set(ByVal value As List(Of Point3d))
            _LinkPointsSOE = value
        End Set
    End Property
    Property LinkCode() As String
        Get
            Return _LinkCode
        End Get
        Set(ByVal value As String)
            _LinkCode = value
        End Set
    End Property
    Property SectionStation() As Double
        Get
            Return _SectionStation
        End Get
        Set(ByVal value As Double)
            _SectionStation = value
        End Set
    End Property
    Public Function GetLinkPoints(surface As TinSurface) As List(Of Point3d)
        Dim bGetPointsFromSurface As Boolean = False
        Dim linkPointsResult As New List(Of Point3d)
        For Each pt As Point3d In _LinkPoints

            ' Points lying on the surface are kept, and a single point off it is enough for the
            ' sampled points to be appended after the kept ones.
            If pt.Z.ApproximatelyEquals(surface.FindElevationAtXYWithCatch(pt.X, pt.Y)) Then
                linkPointsResult.Add(pt)
            Else
                bGetPointsFromSurface = True
            End If
        Next
        If bGetPointsFromSurface Then
            linkPointsResult.AddRange(GetPointsFromSurface(surface))
        End If
        Return linkPointsResult
    End Function
    Private Function GetPointsFromSurface(ByRef surface As TinSurface) As List(Of Point3d)
        Dim resultSampled As New List(Of Point3d)
        Try 'It will work on most of the cases, > No need to try to do stratify the cases

            Dim linkPointSorted As List(Of Point3d)
            ' OrderBy is stable, so when all X values tie, the first and last SOE points in list
            ' order become the ends.
            linkPointSorted = _LinkPointsSOE.OrderBy(Function(obj) obj.X).ToList()

            ' IndexOf finds the first equal SOE point and that index picks the drawing point, so
            ' duplicate SOE points resolve to the earliest one.
            Dim firstMatchPoint As Point3d = _LinkPoints(_LinkPointsSOE.IndexOf(linkPointSorted.First()))
            Dim lastMatchPoint As Point3d = _LinkPoints(_LinkPointsSOE.IndexOf(linkPointSorted.Last()))

            ' The line is added to model space only for the sampling; the transaction is not
            ' committed, so it is removed again.
            Using link As New Line(firstMatchPoint, lastMatchPoint)
                Using tr As Transaction = surface.Database.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = tr.GetObject(surface.Database.BlockTableId, OpenMode.ForRead)
                    Dim modelSpace As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    modelSpace.AppendEntity(link)
                    tr.AddNewlyCreatedDBObject(link, True)
                    Dim pts As Point3dCollection = surface.SampleElevations(link.ObjectId)
                    For Each obj In pts
                        ' A null item becomes a default Point3d at the origin.
                        Dim pt_zero As Point3d = If(obj Is Nothing, Nothing, CType(obj, Point3d))
                        resultSampled.Add(pt_zero)
                    Next
                End Using
            End Using
        Catch ex As Exception
        End Try

        ' Any exception above is swallowed, so the caller gets whatever samples were collected,
        ' possibly none.
        Return resultSampled
    End Function
End Class
