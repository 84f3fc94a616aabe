' Holds one corridor link's code, station and two parallel point lists, and checks the link
' against a TIN surface. Callers fill LinkPoints and LinkPointsSOE index for index. LinkSlope
' reads only the SOE list. GetLinkPoints compares LinkPoints with the surface and, when any point
' is off it, calls GetPointsFromSurface. That method uses both lists to pick the link's two end
' points and samples the surface between them through a temporary line.
Option Explicit On

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices


Public Class CorridorLinkData
    Private _LinkSlope As Double
    ''' <summary>
    ''' Entry i here and entry i in _LinkPointsSOE describe the same point; GetPointsFromSurface
    ''' maps SOE points back to this list by index, so the two lists must keep the same length and
    ''' order.
    ''' </summary>
    Private _LinkPoints As New List(Of Point3d)
    Private _LinkPointsSOE As New List(Of Point3d)
    Private _LinkCode As String
    Private _SectionStation As Double


    ''' <summary>
    ''' Slope of the first two SOE points, taking Y as horizontal offset and Z as elevation, signed
    ''' from the point nearer Y = 0 outward, so point order does not matter. Example: (0,2,10) and
    ''' (0,5,9.94) give HorDiff 3 and vertDiff 9.94 - 10 = -0.06, so the slope is -0.02; swapping
    ''' the points gives the same result. Fewer than two points give 0.
    ''' </summary>
    ReadOnly Property LinkSlope As Double
        Get
            If _LinkPointsSOE.Count > 1 Then
                Dim HorDiff As Double = Math.Abs(_LinkPointsSOE(1).Y - _LinkPointsSOE(0).Y)
                Dim vertDiff As Double

                If Math.Abs(_LinkPointsSOE(1).Y) > Math.Abs(_LinkPointsSOE(0).Y) Then
                    vertDiff = _LinkPointsSOE(1).Z - _LinkPointsSOE(0).Z
                Else
                    vertDiff = _LinkPointsSOE(0).Z - _LinkPointsSOE(1).Z
                End If

                Return vertDiff / HorDiff
            Else
                Return 0.0
            End If
        End Get
    End Property
    Public Property LinkPoints As List(Of Point3d)
        Get
            Return _LinkPoints
        End Get
        Set(value As List(Of Point3d))
            _LinkPoints = value
        End Set
    End Property
    Public Property LinkPointsSOE As List(Of Point3d)
        Get
            Return _LinkPointsSOE
        End Get
        Set(value As List(Of Point3d))
            _LinkPointsSOE = value
        End Set
    End Property
    Public Property LinkCode As String
        Get
            Return _LinkCode
        End Get
        Set(value As String)
            _LinkCode = value
        End Set
    End Property
    Public Property SectionStation As Double
        Get
            Return _SectionStation
        End Get
        Set(value As Double)
            _SectionStation = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps each link point whose Z already matches the surface elevation at its X,Y, in input
    ''' order. If any point misses, the surface samples between the link's end points are appended
    ''' after the kept points, so the result can hold both kinds.
    ''' </summary>
    Public Function GetLinkPoints(surface As Autodesk.Civil.DatabaseServices.TinSurface) As List(Of Point3d)
        Dim missElev As Boolean = False
        Dim corrLinkPoints As New List(Of Point3d)
        For Each point As Point3d In _LinkPoints
            Dim newPointElev As Double = surface.FindElevationAtXYWithCatch(point.X, point.Y)
            If point.Z.ApproximatelyEquals(newPointElev) Then
                corrLinkPoints.Add(point)
            Else
                missElev = True
            End If
        Next
        If missElev Then
            corrLinkPoints.AddRange(GetPointsFromSurface(surface))
        End If

        Return corrLinkPoints
    End Function

    Private Function GetPointsFromSurface(ByRef surface As Autodesk.Civil.DatabaseServices.TinSurface) As List(Of Point3d)
        Dim linkPoints As New List(Of Point3d)
        ' Any exception, such as an empty SOE list or a _LinkPoints list shorter than the SOE
        ' list, is swallowed and whatever was collected, usually nothing, is returned.
        Try
            ' Ordering by X finds the two SOE end points; IndexOf gives their positions, which
            ' select the matching points from _LinkPoints. With duplicate SOE points, IndexOf
            ' returns the first match.
            Dim pointList As List(Of Point3d) = _LinkPointsSOE.OrderBy(Function(obj) obj.X).ToList
            Dim p1 As Point3d = _LinkPoints(_LinkPointsSOE.IndexOf(pointList.First))
            Dim p2 As Point3d = _LinkPoints(_LinkPointsSOE.IndexOf(pointList.Last))

            Dim sampledPoints As Point3dCollection
            ' SampleElevations takes an entity id, so the line has to be appended to model space
            ' before sampling.
            Using tmpLine As New Line(p1, p2)
                ' The transaction is never committed, so disposing it aborts it and the temporary
                ' line is removed again; sampledPoints is obtained before that happens.
                Using tr As Transaction = surface.Database.TransactionManager.StartTransaction()
                    Dim modelSpace As BlockTableRecord = CType(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(surface.Database), OpenMode.ForWrite), BlockTableRecord)
                    modelSpace.AppendEntity(tmpLine)
                    tr.AddNewlyCreatedDBObject(tmpLine, True)
                    sampledPoints = surface.SampleElevations(tmpLine.ObjectId)
                End Using
            End Using

            For Each pnt As Point3d In sampledPoints
                linkPoints.Add(pnt)
            Next
        Catch ex As Exception
        End Try

        Return linkPoints
    End Function

End Class
