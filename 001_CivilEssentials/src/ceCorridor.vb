' Reads station and feature-line data from a Civil 3D corridor through the roadway COM API and
' returns it as AutoLISP list data in a ResultBuffer. Each function finds the corridor in the
' active document by name, ignoring case. It then walks only the baselines whose profile name
' equals the given one exactly, with case counting. When no corridor matches, the buffer comes
' back empty. Otherwise the output is wrapped in one outer list, which stays empty if no baseline
' matches.
Imports Autodesk
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class ceCorridor

    Public Shared Function GetCorridorStations(CorridorName As String, ProfileName As String) As ResultBuffer
        Dim ResBuf As New ResultBuffer
        Dim AeccDoc As AECC.Interop.UiRoadway.AeccRoadwayDocument
        AeccDoc = ceApp.RoadCOMApp.ActiveDocument
        Dim AeccCorridor As AECC.Interop.Roadway.AeccCorridor
        Dim ExistingCorr As AECC.Interop.Roadway.AeccCorridor = Nothing
        ' The loop does not stop at a match, so when several corridor names match ignoring case,
        ' the last one found is used.
        For Each AeccCorridor In AeccDoc.Corridors
            If AeccCorridor.Name.ToUpper = CorridorName.ToUpper Then
                ExistingCorr = AeccCorridor
            End If
        Next

        If ExistingCorr IsNot Nothing Then
            ResBuf.Add(New TypedValue(LispDataType.ListBegin, -1))

            Dim i As Integer
            Dim Baselines As AECC.Interop.Roadway.AeccBaselines = ExistingCorr.Baselines
            ' Stations of every matching baseline go into one flat list. For example, baselines
            ' with stations 0, 20 and 0, 50 give (0.0 20.0 0.0 50.0), so stations repeated across
            ' baselines are kept.
            For i = 0 To Baselines.Count - 1
                Dim Baseline As AECC.Interop.Roadway.AeccBaseline = Baselines.Item(i)
                If Baseline.Profile.Name = ProfileName Then
                    Dim AeccStations As Double() = Baseline.GetSortedStations
                    Dim k As Integer
                    ' UBound gives the last index, so every sorted station is added in order.
                    For k = 0 To UBound(AeccStations)
                        ResBuf.Add(New TypedValue(LispDataType.Double, AeccStations(k)))
                    Next
                End If
            Next

            ResBuf.Add(New TypedValue(LispDataType.ListEnd, -1))
        End If

        Return ResBuf
    End Function

    ''' <summary>
    ''' Returns one (code x y z) sublist for each feature-line point whose station lies within
    ''' 0.000001 of the requested station. It searches every feature line in the main feature-line
    ''' set of each matching baseline.
    ''' </summary>
    Public Shared Function GetCorridorFeatureLinePointsByStation(CorridorName As String, ProfileName As String, station As Double) As ResultBuffer
        Dim AeccDocument As AECC.Interop.UiRoadway.AeccRoadwayDocument
        Dim ResBuf As New ResultBuffer
        AeccDocument = ceApp.RoadCOMApp.ActiveDocument

        ' Initialize ExistingCorr as Nothing to allow for proper null checking
        Dim ExistingCorr As AECC.Interop.Roadway.AeccCorridor = Nothing

        ' Find the corridor by name
        For Each AeccCorridor As AECC.Interop.Roadway.AeccCorridor In AeccDocument.Corridors
            If AeccCorridor.Name.ToUpper = CorridorName.ToUpper Then
                ExistingCorr = AeccCorridor
            End If
        Next

        ' Check if a corridor was found
        If ExistingCorr IsNot Nothing Then
            ResBuf.Add(New TypedValue(LispDataType.ListBegin, -1))

            Dim Baselines As AECC.Interop.Roadway.AeccBaselines = ExistingCorr.Baselines
            For i = 0 To Baselines.Count - 1
                Dim Baseline As AECC.Interop.Roadway.AeccBaseline = Baselines.Item(i)
                If Baseline.Profile.Name = ProfileName Then
                    ' The outer loop runs over groups of feature lines and the inner loop over the
                    ' lines in each group, so every main-baseline feature line is visited.
                    Dim FeatlinesCol As AECC.Interop.Roadway.AeccFeatureLinesCol = Baseline.MainBaselineFeatureLines.FeatureLinesCol
                    For j = 0 To FeatlinesCol.Count - 1
                        Dim FeatureLines As AECC.Interop.Roadway.AeccFeatureLines = FeatlinesCol.Item(j)
                        For k = 0 To FeatureLines.Count - 1
                            Dim FeatureLine As AECC.Interop.Roadway.AeccFeatureLine = FeatureLines.Item(k)
                            Dim FLPoints As AECC.Interop.Roadway.AeccFeatureLinePoints = FeatureLine.FeatureLinePoints

                            For l = 0 To FLPoints.Count - 1
                                Dim FLPoint As AECC.Interop.Roadway.AeccFeatureLinePoint = FLPoints.Item(l)

                                ' Check if the current point's station matches the specified station
                                If Math.Abs(FLPoint.Station - station) < 0.000001 Then ' Assuming a tolerance for floating point comparison
                                    Dim XYZ As Double() = FLPoint.XYZ
                                    ResBuf.Add(New TypedValue(LispDataType.ListBegin, -1))
                                    ' The code name comes first so the caller can tell which
                                    ' feature line each point belongs to; several points at the
                                    ' same station each get their own sublist.
                                    ResBuf.Add(New TypedValue(LispDataType.Text, FeatureLine.CodeName))
                                    ResBuf.Add(New TypedValue(LispDataType.Double, XYZ(0)))
                                    ResBuf.Add(New TypedValue(LispDataType.Double, XYZ(1)))
                                    ResBuf.Add(New TypedValue(LispDataType.Double, XYZ(2)))
                                    ResBuf.Add(New TypedValue(LispDataType.ListEnd, -1))
                                End If
                            Next
                        Next
                    Next
                End If
            Next

            ResBuf.Add(New TypedValue(LispDataType.ListEnd, -1))
        End If

        Return ResBuf
    End Function

    ''' <summary>
    ''' Builds one entry per feature line in the form (code ((station x y z) ...)), listing every
    ''' point in the order the COM collection returns them. For example, a line with two points
    ''' gives (code ((0.0 x1 y1 z1) (10.0 x2 y2 z2))).
    ''' </summary>
    Public Shared Function GetCorridorFeatureLinePoints(CorridorName As String, ProfileName As String) As ResultBuffer
        Dim AeccDocument As AECC.Interop.UiRoadway.AeccRoadwayDocument
        Dim ResBuf As New ResultBuffer
        AeccDocument = ceApp.RoadCOMApp.ActiveDocument
        Dim ExistingCorr As AECC.Interop.Roadway.AeccCorridor = Nothing
        For Each AeccCorridor As AECC.Interop.Roadway.AeccCorridor In AeccDocument.Corridors
            If AeccCorridor.Name.ToUpper = CorridorName.ToUpper Then
                ExistingCorr = AeccCorridor
            End If
        Next
        If ExistingCorr IsNot Nothing Then
            ResBuf.Add(New TypedValue(LispDataType.ListBegin, -1))

            Dim i As Integer
            Dim Baselines As AECC.Interop.Roadway.AeccBaselines = ExistingCorr.Baselines
            For i = 0 To Baselines.Count - 1
                Dim Baseline As AECC.Interop.Roadway.AeccBaseline = Baselines.Item(i)
                If Baseline.Profile.Name = ProfileName Then
                    Dim FeatlinesCol As AECC.Interop.Roadway.AeccFeatureLinesCol = Baseline.MainBaselineFeatureLines.FeatureLinesCol
                    For j = 0 To FeatlinesCol.Count - 1
                        Dim FeatureLines As AECC.Interop.Roadway.AeccFeatureLines = FeatlinesCol.Item(j)
                        For k = 0 To FeatureLines.Count - 1
                            Dim FeatureLine As AECC.Interop.Roadway.AeccFeatureLine = FeatureLines.Item(k)
                            ' Each feature line opens two lists here, its entry and the point list
                            ' inside it, and both are closed after the point loop, so the begin
                            ' and end markers must stay paired.
                            ResBuf.Add(New TypedValue(LispDataType.ListBegin, -1))
                            ResBuf.Add(New TypedValue(LispDataType.Text, FeatureLine.CodeName))
                            Dim FLPoints As AECC.Interop.Roadway.AeccFeatureLinePoints = FeatureLine.FeatureLinePoints
                            ResBuf.Add(New TypedValue(LispDataType.ListBegin, -1))
                            For l = 0 To FLPoints.Count - 1
                                Dim FLPoint As AECC.Interop.Roadway.AeccFeatureLinePoint = FLPoints.Item(l)
                                Dim XYZ As Double() = FLPoint.XYZ

                                ResBuf.Add(New TypedValue(LispDataType.ListBegin, -1))
                                ResBuf.Add(New TypedValue(LispDataType.Double, FLPoint.Station))
                                ResBuf.Add(New TypedValue(LispDataType.Double, XYZ(0)))
                                ResBuf.Add(New TypedValue(LispDataType.Double, XYZ(1)))
                                ResBuf.Add(New TypedValue(LispDataType.Double, XYZ(2)))
                                ResBuf.Add(New TypedValue(LispDataType.ListEnd, -1))
                            Next
                            ResBuf.Add(New TypedValue(LispDataType.ListEnd, -1))
                            ResBuf.Add(New TypedValue(LispDataType.ListEnd, -1))
                        Next
                    Next


                End If
            Next

            ' Closes the outer list opened once the corridor was found.
            ResBuf.Add(New TypedValue(LispDataType.ListEnd, -1))
        End If

        Return ResBuf
    End Function

End Class
