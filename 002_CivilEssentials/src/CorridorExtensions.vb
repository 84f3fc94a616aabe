Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module CorridorExtensions

    ''' <summary>
    ''' Returns a list of link code values &amp; point output
    ''' </summary>
    ''' <param name="oCorr"></param>
    ''' <param name="pointCodeName">String</param>
    ''' <returns>List of class objects containing link code values (string), and point output (3DPoint)</returns>
    Public Function GetCorridorLinkCodes(oCorr As Corridor, pointCodeName As String) As List(Of CorridorLinkData)
        ' Every baseline, region and applied assembly is walked, so the result holds one entry per
        ' link that carries this code, across the whole corridor.
        Dim LDL As New List(Of CorridorLinkData)
        For Each bl As Baseline In oCorr.Baselines
            Dim coAlign As Alignment = bl.AlignmentId.GetObject(OpenMode.ForRead)
            For Each brg As BaselineRegion In bl.BaselineRegions
                For Each aa As AppliedAssembly In brg.AppliedAssemblies 'each section in a subassembly
                    For Each cl As CalculatedLink In aa.GetLinksByCode(pointCodeName) 'gets all links in an applied assembly
                        ' The entry is added even when every point conversion fails, so callers
                        ' can get an entry with empty point lists and a default station.
                        Dim cds As New CorridorLinkData 'this will contain all the link codes, data shortcut, and datapoint objects for each individual link in section. created as blank parent object.
                        For Each cp As CalculatedPoint In cl.CalculatedPoints 'within each link in the alignment section there is 1 or more points. used for connecting multiple points.
                            Try
                                'adding list of point coordinates associated with the link code (note so far point codes are not used here, just link codes)
                                Dim testxyz As Point3d = bl.StationOffsetElevationToXYZ(cp.StationOffsetElevationToBaseline)

                                ' Station and offset stay relative to the baseline, but Z comes
                                ' from the converted world point, so both lists share the same
                                ' elevation.
                                cds.LinkPointsSOE.Add(New Point3d(cp.StationOffsetElevationToBaseline.X, cp.StationOffsetElevationToBaseline.Y, testxyz.Z))
                                cds.LinkPoints.Add(testxyz)
                                ' Overwritten for each point, so it ends as the station of the
                                ' last point that converted.
                                cds.SectionStation = (cp.StationOffsetElevationToBaseline.X)
                            Catch ex As Exception
                                'exception thrown by link code linear network (LCLN). corporate policy states LCLN should not be used for CAD
                            End Try
                        Next
                        LDL.Add(cds) 'adding this link to the section list
                    Next
                Next
            Next
        Next
        Return LDL
    End Function

    ''' <summary>
    ''' Returns a list of point code values &amp; point output
    ''' </summary>
    ''' <param name="oCorr">Corridor object</param>
    ''' <param name="pointCodeName">String</param>
    ''' <returns>List of class objects containing point code values (string), and point output (3DPoint)</returns>
    Public Function GetCorridorPointCodes(oCorr As Corridor, pointCodeName As String) As List(Of CorridorPointData)
        Dim LDL As New List(Of CorridorPointData)
        For Each bl As Baseline In oCorr.Baselines
            Dim coAlign As Alignment = bl.AlignmentId.GetObject(OpenMode.ForRead)
            For Each brg As BaselineRegion In bl.BaselineRegions
                For Each aa As AppliedAssembly In brg.AppliedAssemblies 'each section in a subassembly
                    For Each cp As CalculatedPoint In aa.GetPointsByCode(pointCodeName) 'gets all points in an applied assembly
                        ' Added below only when the conversion succeeds; a point that fails to
                        ' convert is skipped.
                        Dim cds As New CorridorPointData 'this will contain the point data for each individual point in section. created as blank parent object.
                        Try
                            'adding point coordinates associated with the point code
                            Dim testxyz As Point3d = bl.StationOffsetElevationToXYZ(cp.StationOffsetElevationToBaseline)
                            ' Station and offset stay relative to the baseline; Z is taken from
                            ' the converted world point.
                            cds.PointLocationSOE = New Point3d(cp.StationOffsetElevationToBaseline.X, cp.StationOffsetElevationToBaseline.Y, testxyz.Z)
                            cds.PointLocation = testxyz
                            cds.SectionStation = (cp.StationOffsetElevationToBaseline.X)
                        Catch ex As Exception
                            'exception thrown by link code linear network (LCLN). corporate policy states LCLN should not be used for CAD
                            Continue For
                        End Try
                        LDL.Add(cds) 'adding this point to the section list 

                    Next
                Next
            Next
        Next
        Return LDL
    End Function

    ''' <summary>
    ''' Returns the Xyz coordinates of a SOE (or XZY) at a baseline.
    ''' </summary>
    ''' <param name="bl"></param>
    ''' <param name="soe"></param>
    ''' <returns></returns>
    Public Function StationOffsetElevationToXYZ(bl As Baseline, soe As Point3d) As Point3d
        ' The call is late-bound by name on the runtime type of bl, so it reaches the Baseline
        ' member rather than this module function.
        Dim args As Object() = New Object() {soe}
        ' This indicates which parameters can be modified
        ' For unmodified parameters we can pass nothing element
        Dim modifiers As New System.Reflection.ParameterModifier(1)
        ' Marks the single argument as passed by value.
        modifiers(0) = False
        Dim modifierArray = New System.Reflection.ParameterModifier() {modifiers}
        Dim result = bl.[GetType]().InvokeMember("StationOffsetElevationToXYZ", System.Reflection.BindingFlags.InvokeMethod, Nothing, bl, args, modifierArray, Nothing, Nothing)
        ' A null result gives the origin (0,0,0) rather than Nothing, so callers cannot tell it
        ' apart from a real point at the origin.
        Return (If(result Is Nothing, New Point3d(), CType(result, Point3d)))
    End Function

End Module
