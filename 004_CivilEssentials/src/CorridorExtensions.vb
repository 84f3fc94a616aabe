' Extracts points from a corridor's applied assemblies by code and converts their
' station-offset-elevation values to drawing coordinates. Both getters walk every baseline, then
' its regions, then each region's applied assemblies, so results come in baseline order, then by
' region and assembly. Each conversion goes through StationOffsetElevationToXYZ below, and the
' getters catch its exceptions one point at a time.
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module CorridorExtensions
    <Runtime.CompilerServices.Extension()>
    Public Function GetCorridorLinkCodes(ByVal oCorr As Corridor, ByVal pointCodeName As String) As List(Of CorridorLinkData)
        Dim oCPs As New List(Of CorridorLinkData)
        For Each oBaseline As Baseline In oCorr.Baselines
            Dim oAlign As Alignment = oBaseline.AlignmentId.GetObject(OpenMode.ForRead)
            For Each oBR As BaselineRegion In oBaseline.BaselineRegions
                For Each oAA As AppliedAssembly In oBR.AppliedAssemblies
                    ' One CorridorLinkData is built for each link whose code matches, and it holds
                    ' that link's calculated points in order.
                    For Each oCLink As CalculatedLink In oAA.GetLinksByCode(pointCodeName)
                        Dim sLinkDatum As New CorridorLinkData
                        For Each oCP As CalculatedPoint In oCLink.CalculatedPoints
                            Try
                                Dim pt3d As Point3d = oBaseline.StationOffsetElevationToXYZ(oCP.StationOffsetElevationToBaseline)
                                ' The SOE copy keeps station and offset but takes its Z from the
                                ' converted world point, not from the baseline-relative elevation.
                                sLinkDatum.LinkPointsSOE.Add(New Point3d(oCP.StationOffsetElevationToBaseline.X, oCP.StationOffsetElevationToBaseline.Y, pt3d.Z))
                                sLinkDatum.LinkPoints.Add(pt3d)
                                ' Overwritten for each point, so it ends as the station of the
                                ' last point that converted.
                                sLinkDatum.SectionStation = oCP.StationOffsetElevationToBaseline.X
                            Catch ex As Exception

                            End Try
                        Next

                        ' Added even when every point failed, in which case both point lists are
                        ' empty.
                        oCPs.Add(sLinkDatum)
                    Next
                Next
            Next

        Next

        Return oCPs
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetCorridorPointCodes(ByVal oCorr As Corridor, ByVal pointCodeName As String) As List(Of CorridorPointData)
        Dim oCPs As New List(Of CorridorPointData)
        For Each oBaseline As Baseline In oCorr.Baselines
            Dim oAlign As Alignment = oBaseline.AlignmentId.GetObject(OpenMode.ForRead)
            For Each oBR As BaselineRegion In oBaseline.BaselineRegions
                For Each oAA As AppliedAssembly In oBR.AppliedAssemblies
                    For Each oCP As CalculatedPoint In oAA.GetPointsByCode(pointCodeName)
                        Dim sPointDatum As New CorridorPointData
                        Try
                            ' Same SOE-to-XYZ pattern as the link version, but one
                            ' CorridorPointData is built per point.
                            Dim pt3d As Point3d = oBaseline.StationOffsetElevationToXYZ(oCP.StationOffsetElevationToBaseline)
                            sPointDatum.PointLocationSOE = New Point3d(oCP.StationOffsetElevationToBaseline.X, oCP.StationOffsetElevationToBaseline.Y, pt3d.Z)
                            sPointDatum.PointLocation = pt3d
                            sPointDatum.SectionStation = oCP.StationOffsetElevationToBaseline.X
                        Catch ex As Exception
                            ' A point that fails to convert is skipped.
                            Continue For
                        End Try

                        oCPs.Add(sPointDatum)
                    Next
                Next
            Next

        Next

        Return oCPs
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function StationOffsetElevationToXYZ(ByVal bl As Baseline, ByVal soe As Point3d) As Point3d
        Dim values As Object() = New Object(0) {}
        values(0) = soe
        Dim invalidPrams As Reflection.ParameterModifier() = New Reflection.ParameterModifier(0) {}
        invalidPrams(0) = New Reflection.ParameterModifier(1)
        invalidPrams(0)(0) = False
        ' Calls the baseline's member named StationOffsetElevationToXYZ through late-bound
        ' reflection, passing the point by value as the single False ParameterModifier marks it;
        ' errors surface to the caller as exceptions.
        Dim val As Object = bl.GetType().InvokeMember("StationOffsetElevationToXYZ", Reflection.BindingFlags.InvokeMethod, Nothing, bl, values, invalidPrams, Nothing, Nothing)
        ' A null result falls back to a point at the origin.
        If (val Is Nothing) Then
            Return New Point3d()
        End If

        Return CType(val, Point3d)
    End Function
End Module
