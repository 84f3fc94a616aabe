' Exposes Civil 3D corridor data to AutoLISP by returning ResultBuffers built from ListBegin and
' ListEnd markers around values. Each of the three functions repeats the same steps. They fetch
' the active roadway document through ceApp.RoadCOMApp and find the corridor by a case-insensitive
' name match. They then walk every baseline whose profile name equals ProfileName exactly, with
' case mattering. When no corridor matches, the buffer is returned with no values and not even
' list markers. When several baselines match, their output is appended in baseline order inside
' one outer list.
Imports Autodesk
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AECC.Interop

Public Class ceCorridor

    ''' <summary>
    ''' Retrieves a list of station values for a Corridor as a Lisp list
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetCorridorStations(ByVal CorridorName As String, ByVal ProfileName As String) As ResultBuffer
        Dim theResultBuffer As New ResultBuffer

        Dim oRoadDoc As AECC.Interop.UiRoadway.AeccRoadwayDocument

        ' Each call resolves the roadway application and its active document again, because
        ' RoadCOMApp is not cached.
        oRoadDoc = CeApp.RoadCOMApp.ActiveDocument

        'Find the corridor
        Dim ThisCorCol As AECC.Interop.Roadway.AeccCorridor
        Dim ThisCor As AECC.Interop.Roadway.AeccCorridor = Nothing
        ' The loop does not stop at the first hit, so if two corridors differ only in case, the
        ' later one in the collection is used.
        For Each ThisCorCol In oRoadDoc.Corridors
            If ThisCorCol.Name.ToUpper = CorridorName.ToUpper Then ThisCor = ThisCorCol
        Next

        Dim i, j, k As Integer

        If ThisCor IsNot Nothing Then


            ' The ListBegin and ListEnd markers carry -1 as a placeholder value. Every ListBegin
            ' added in these functions has a matching ListEnd.
            theResultBuffer.Add(New TypedValue(LispDataType.ListBegin, -1))

            'Loop through the Baselines
            Dim Baselines As AECC.Interop.Roadway.AeccBaselines = ThisCor.Baselines
            Dim Baseline As AECC.Interop.Roadway.AeccBaseline
            For i = 0 To Baselines.Count - 1
                Baseline = Baselines.Item(i)

                'Is this correct Profile
                If Baseline.Profile.Name = ProfileName Then
                    ' The sorted stations are appended as a flat list of doubles, for example (0.0
                    ' 25.0 50.0). For two matching baselines, the second baseline's stations
                    ' follow the first's in the same list.
                    Dim stations As Double() = Baseline.GetSortedStations()
                    For j = 0 To UBound(stations)
                        theResultBuffer.Add(New TypedValue(LispDataType.Double, stations(j)))
                    Next
                End If
            Next

            theResultBuffer.Add(New TypedValue(LispDataType.ListEnd, -1))
        End If


        Return theResultBuffer
    End Function

    ''' <summary>
    ''' Returns a CEFL and a Group of Corresponding heights
    ''' </summary>
    ''' <param name="CorridorName"></param>
    ''' <param name="ProfileName"></param>
    ''' <returns></returns>
    Public Shared Function GetCorridorFeatureLinePoints(ByVal CorridorName As String, ByVal ProfileName As String) As ResultBuffer
        'XYZ(0) Easting
        'XYZ(1) Northing
        'XYZ(2) Elevation.

        Dim ceFLResultBuffer As New ResultBuffer
        ' Builds one entry per feature line across all feature-line groups of each matching
        ' baseline. Each entry has the form (code ((station x y z) ...)). For example, one feature
        ' line with code "ETW" and two points gives (("ETW" ((0.0 x y z) (10.0 x y z)))).
        Dim oRoadDoc As AECC.Interop.UiRoadway.AeccRoadwayDocument

        oRoadDoc = CeApp.RoadCOMApp.ActiveDocument

        'Find the corridor
        Dim ThisCorCol As AECC.Interop.Roadway.AeccCorridor
        Dim ThisCor As AECC.Interop.Roadway.AeccCorridor = Nothing
        For Each ThisCorCol In oRoadDoc.Corridors
            If ThisCorCol.Name.ToUpper = CorridorName.ToUpper Then ThisCor = ThisCorCol
        Next

        If ThisCor IsNot Nothing Then

            ' This outer list encloses all feature-line entries from every matching baseline.
            ceFLResultBuffer.Add(New TypedValue(LispDataType.ListBegin, -1))

            'Loop through the Baselines
            Dim i, j, k, l As Integer
            Dim Baselines As AECC.Interop.Roadway.AeccBaselines = ThisCor.Baselines
            Dim Baseline As AECC.Interop.Roadway.AeccBaseline
            For i = 0 To Baselines.Count - 1
                Baseline = Baselines.Item(i)


                'Is this correct Profile
                If Baseline.Profile.Name = ProfileName Then

                    'Generate CEFL
                    Dim BLFLs As AECC.Interop.Roadway.AeccBaselineFeatureLines = Baseline.MainBaselineFeatureLines
                    Dim FLCS As AECC.Interop.Roadway.AeccFeatureLinesCol = BLFLs.FeatureLinesCol
                    For j = 0 To FLCS.Count - 1
                        Dim FLS As AECC.Interop.Roadway.AeccFeatureLines
                        FLS = FLCS.Item(j)
                        ' The inner collections are walked by index in their own order, so entries
                        ' follow collection order and are not sorted.
                        For k = 0 To FLS.Count - 1
                            Dim FLine As AECC.Interop.Roadway.AeccFeatureLine
                            FLine = FLS.Item(k)
                            ' This opens the entry for one feature line, whose code name comes
                            ' first.
                            ceFLResultBuffer.Add(New TypedValue(LispDataType.ListBegin, -1))
                            ceFLResultBuffer.Add(New TypedValue(LispDataType.Text, FLine.CodeName))
                            Dim FLPts As AECC.Interop.Roadway.AeccFeatureLinePoints = FLine.FeatureLinePoints
                            ' This opens the point list. A feature line with no points still gives
                            ' (code ()).
                            ceFLResultBuffer.Add(New TypedValue(LispDataType.ListBegin, -1))
                            For l = 0 To FLPts.Count - 1
                                Dim FLPt As AECC.Interop.Roadway.AeccFeatureLinePoint
                                FLPt = FLPts.Item(l)
                                Dim XYZ As Double()
                                XYZ = FLPt.XYZ()
                                ' Each point becomes a four-element list with station first, then
                                ' the three coordinates.
                                ceFLResultBuffer.Add(New TypedValue(LispDataType.ListBegin, -1))
                                ceFLResultBuffer.Add(New TypedValue(LispDataType.Double, FLPt.Station))
                                ceFLResultBuffer.Add(New TypedValue(LispDataType.Double, XYZ(0)))
                                ceFLResultBuffer.Add(New TypedValue(LispDataType.Double, XYZ(1)))
                                ceFLResultBuffer.Add(New TypedValue(LispDataType.Double, XYZ(2)))

                                ceFLResultBuffer.Add(New TypedValue(LispDataType.ListEnd, -1))
                            Next
                            ' The first ListEnd closes the point list and the second closes the
                            ' feature-line entry opened before the code name. Removing either one
                            ' shifts the nesting of everything after it.
                            ceFLResultBuffer.Add(New TypedValue(LispDataType.ListEnd, -1))
                            ceFLResultBuffer.Add(New TypedValue(LispDataType.ListEnd, -1))
                        Next
                    Next
                End If
            Next

            ceFLResultBuffer.Add(New TypedValue(LispDataType.ListEnd, -1))
        End If

        Return ceFLResultBuffer
    End Function

    ''' <summary>
    ''' Walks the same baselines and feature lines as GetCorridorFeatureLinePoints, but keeps only
    ''' points at the given station. Each kept point becomes a flat (code x y z) entry without the
    ''' station, and every match sits in one outer list. A point never becomes a separate list under
    ''' its feature line. If nothing matches, the result is the empty outer list.
    ''' </summary>
    Public Shared Function GetCorridorFeatureLinePointsByStation(ByVal CorridorName As String, ByVal ProfileName As String, station As Double) As ResultBuffer
        'XYZ(0) Easting
        'XYZ(1) Northing
        'XYZ(2) Elevation.

        Dim ceFLResultBuffer As New ResultBuffer
        Dim oRoadDoc As AECC.Interop.UiRoadway.AeccRoadwayDocument

        oRoadDoc = CeApp.RoadCOMApp.ActiveDocument

        'Find the corridor
        Dim ThisCorCol As AECC.Interop.Roadway.AeccCorridor
        Dim ThisCor As AECC.Interop.Roadway.AeccCorridor = Nothing
        For Each ThisCorCol In oRoadDoc.Corridors
            If ThisCorCol.Name.ToUpper = CorridorName.ToUpper Then ThisCor = ThisCorCol
        Next

        If ThisCor IsNot Nothing Then

            ceFLResultBuffer.Add(New TypedValue(LispDataType.ListBegin, -1))

            'Loop through the Baselines
            Dim i, j, k, l As Integer
            Dim Baselines As AECC.Interop.Roadway.AeccBaselines = ThisCor.Baselines
            Dim Baseline As AECC.Interop.Roadway.AeccBaseline
            For i = 0 To Baselines.Count - 1
                Baseline = Baselines.Item(i)


                'Is this correct Profile
                If Baseline.Profile.Name = ProfileName Then

                    'Generate CEFL
                    Dim BLFLs As AECC.Interop.Roadway.AeccBaselineFeatureLines = Baseline.MainBaselineFeatureLines
                    Dim FLCS As AECC.Interop.Roadway.AeccFeatureLinesCol = BLFLs.FeatureLinesCol
                    For j = 0 To FLCS.Count - 1
                        Dim FLS As AECC.Interop.Roadway.AeccFeatureLines
                        FLS = FLCS.Item(j)
                        For k = 0 To FLS.Count - 1
                            Dim FLine As AECC.Interop.Roadway.AeccFeatureLine
                            FLine = FLS.Item(k)

                            Dim FLPts As AECC.Interop.Roadway.AeccFeatureLinePoints = FLine.FeatureLinePoints
                            For l = 0 To FLPts.Count - 1
                                Dim FLPt As AECC.Interop.Roadway.AeccFeatureLinePoint
                                FLPt = FLPts.Item(l)
                                ' Points match within a tolerance of 0.000001, not by exact
                                ' equality. For a requested station of 100.0, a point at
                                ' 100.0000004 differs by 4e-7 and is kept, while one at 100.00001
                                ' differs by 1e-5 and is skipped. Several feature lines with a
                                ' point at the station each add an entry.
                                If (Math.Abs(FLPt.Station - station) < 0.000001) Then
                                    Dim XYZ As Double()
                                    XYZ = FLPt.XYZ()
                                    ceFLResultBuffer.Add(New TypedValue(LispDataType.ListBegin, -1))
                                    ' The code name is repeated in every matching entry because
                                    ' entries are not grouped by feature line.
                                    ceFLResultBuffer.Add(New TypedValue(LispDataType.Text, FLine.CodeName))
                                    ceFLResultBuffer.Add(New TypedValue(LispDataType.Double, XYZ(0)))
                                    ceFLResultBuffer.Add(New TypedValue(LispDataType.Double, XYZ(1)))
                                    ceFLResultBuffer.Add(New TypedValue(LispDataType.Double, XYZ(2)))

                                    ceFLResultBuffer.Add(New TypedValue(LispDataType.ListEnd, -1))

                                End If

                            Next
                        Next
                    Next
                End If
            Next

            ' This closes the outer list opened after the corridor was found, whether or not any
            ' point matched.
            ceFLResultBuffer.Add(New TypedValue(LispDataType.ListEnd, -1))
        End If

        Return ceFLResultBuffer
    End Function

End Class
