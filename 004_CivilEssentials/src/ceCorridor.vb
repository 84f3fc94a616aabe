' Reads corridor data through the Civil 3D roadway COM API and returns it as AutoCAD ResultBuffers
' shaped as nested LISP lists, using the LispDataType codes 5016 list begin, 5017 list end, 5001
' real and 5005 text. Each function finds the corridor by name, then visits every baseline whose
' profile has the given name and appends stations or feature line points from all of them into one
' result. Because Option Compare Text is on, the profile name test ignores case, like the corridor
' name test. When no corridor matches, each function returns an empty buffer with no list markers
' at all.
Option Compare Text
Option Explicit On
Option Infer Off

Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AECC.Interop
Imports AeccRoadway = Autodesk.AECC.Interop.Roadway

Public Class ceCorridor

    ''' <summary>
    ''' Returns the sorted stations of the matching baselines as one flat list of reals. For
    ''' example, one baseline with stations 0, 20 and 40 gives (0.0 20.0 40.0); with two matching
    ''' baselines, their stations follow one another with no separator.
    ''' </summary>
    Public Shared Function GetCorridorStations(CorridorName As String, ProfileName As String) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim stationCollection As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim oRoadDoc As UiRoadway.AeccRoadwayDocument = ceApp.RoadCOMApp.ActiveDocument


        Dim corrVar As AeccRoadway.AeccCorridor
        Dim oCorridor As AeccRoadway.AeccCorridor = Nothing
        ' The loop does not stop at a match, so if several corridors share the name, ignoring
        ' case, the last one in the collection is used.
        For Each corrVar In oRoadDoc.Corridors
            If corrVar.Name.ToUpper = CorridorName.ToUpper Then
                oCorridor = corrVar
            End If
        Next


        If Not oCorridor Is Nothing Then
            ' The outer list opens only after a corridor is found; if no baseline profile matches,
            ' the buffer holds just the begin and end markers, which is an empty list.
            stationCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5016, -1))
            Dim oBaselines As AeccRoadway.AeccBaselines = oCorridor.Baselines


            Dim i As Integer
            For i = 0 To oBaselines.Count - 1
                Dim oCurBaseline As AeccRoadway.AeccBaseline = oBaselines.Item(i)
                If oCurBaseline.Profile.Name = ProfileName Then
                    Dim stations() As Double = oCurBaseline.GetSortedStations()
                    Dim k As Integer
                    For k = 0 To UBound(stations)
                        stationCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5001, stations(k)))
                    Next k
                End If
            Next i

            stationCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5017, -1))
        End If
        Return stationCollection
    End Function

    ''' <summary>
    ''' Returns one entry for each feature line in each matching baseline's main feature lines,
    ''' shaped (CodeName ((station x y z) ...)). For a feature line coded CL with two points, the
    ''' buffer gets 5016, 5005 CL, 5016, then 5016 sta x y z 5017 twice, then two 5017, which reads
    ''' as ("CL" ((10.0 x1 y1 z1) (20.0 x2 y2 z2))).
    ''' </summary>
    Public Shared Function GetCorridorFeatureLinePoints(CorridorName As String, ProfileName As String) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim stationCollection As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim oRoadDoc As UiRoadway.AeccRoadwayDocument = ceApp.RoadCOMApp.ActiveDocument


        Dim corrVar As AeccRoadway.AeccCorridor
        Dim oCorridor As AeccRoadway.AeccCorridor = Nothing
        ' Uses the same last-match-wins corridor lookup as GetCorridorStations.
        For Each corrVar In oRoadDoc.Corridors
            If corrVar.Name.ToUpper = CorridorName.ToUpper Then
                oCorridor = corrVar
            End If
        Next


        If Not oCorridor Is Nothing Then
            stationCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5016, -1))
            Dim oBaselines As AeccRoadway.AeccBaselines = oCorridor.Baselines


            Dim i As Integer
            For i = 0 To oBaselines.Count - 1
                Dim oCurBaseline As AeccRoadway.AeccBaseline = oBaselines.Item(i)
                If oCurBaseline.Profile.Name = ProfileName Then
                    Dim oFeatureLinesCol As AeccRoadway.AeccFeatureLinesCol = oCurBaseline.MainBaselineFeatureLines.FeatureLinesCol
                    Dim j As Integer
                    For j = 0 To oFeatureLinesCol.Count - 1
                        Dim oFeatureLines As AeccRoadway.AeccFeatureLines = oFeatureLinesCol.Item(j)
                        Dim k As Integer
                        For k = 0 To oFeatureLines.Count - 1
                            Dim oFeatureLine As AeccRoadway.AeccFeatureLine = oFeatureLines.Item(k)
                            ' Opens the list for one feature line; the second 5016 below opens its
                            ' nested point list, and the two 5017 after the point loop close these
                            ' in reverse order.
                            stationCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5016, -1))
                            stationCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5005, oFeatureLine.CodeName))
                            Dim oFLPoints As AeccRoadway.AeccFeatureLinePoints = oFeatureLine.FeatureLinePoints
                            stationCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5016, -1))
                            Dim u As Integer
                            For u = 0 To oFLPoints.Count - 1
                                Dim oFLPoint As AeccRoadway.AeccFeatureLinePoint = oFLPoints.Item(u)
                                ' XYZ is indexed as a three-element array of x, y and z, which
                                ' follow the station inside each point sublist.
                                Dim myarr() As Double = oFLPoint.XYZ
                                stationCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5016, -1))
                                stationCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5001, oFLPoint.Station))
                                stationCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5001, myarr(0)))
                                stationCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5001, myarr(1)))
                                stationCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5001, myarr(2)))
                                stationCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5017, -1))
                            Next u
                            stationCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5017, -1))
                            stationCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5017, -1))
                        Next k
                    Next j
                End If
            Next i
            ' Closes the outer list. Every begin marker above has a matching end, so the buffer
            ' stays balanced for any number of baselines, feature lines and points, including
            ' zero.
            stationCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5017, -1))
        End If
        Return stationCollection
    End Function
    ''' <summary>
    ''' Collects the points at the requested station from all feature lines of the matching
    ''' baselines. Each point becomes (CodeName x y z) without the station, since the station equals
    ''' the input within tolerance.
    ''' </summary>
    Public Shared Function GetCorridorFeatureLinePointsByStation(CorridorName As String, ProfileName As String, station As Double) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer

        'This function returns the Featurelinepoints for a given corridorname, baselineprofilename, and Station
        'If no point is found exactly on (Or within 1e-6 from) the given Corridor Station, an empty list is returned


        Dim FeaturelinepointsCollection As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim oRoadDoc As UiRoadway.AeccRoadwayDocument = ceApp.RoadCOMApp.ActiveDocument

        Dim corrVar As AeccRoadway.AeccCorridor
        Dim oCorridor As AeccRoadway.AeccCorridor = Nothing
        For Each corrVar In oRoadDoc.Corridors
            If corrVar.Name.ToUpper = CorridorName.ToUpper Then
                oCorridor = corrVar
            End If
        Next

        If Not oCorridor Is Nothing Then
            FeaturelinepointsCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5016, -1))
            Dim oBaselines As AeccRoadway.AeccBaselines = oCorridor.Baselines

            Dim i As Integer
            For i = 0 To oBaselines.Count - 1
                Dim oCurBaseline As AeccRoadway.AeccBaseline = oBaselines.Item(i)
                If oCurBaseline.Profile.Name = ProfileName Then
                    Dim oFeatureLinesCol As AeccRoadway.AeccFeatureLinesCol = oCurBaseline.MainBaselineFeatureLines.FeatureLinesCol
                    Dim j As Integer
                    For j = 0 To oFeatureLinesCol.Count - 1
                        Dim oFeatureLines As AeccRoadway.AeccFeatureLines = oFeatureLinesCol.Item(j)
                        Dim k As Integer
                        For k = 0 To oFeatureLines.Count - 1
                            Dim oFeatureLine As AeccRoadway.AeccFeatureLine = oFeatureLines.Item(k)
                            Dim oFLPoints As AeccRoadway.AeccFeatureLinePoints = oFeatureLine.FeatureLinePoints
                            Dim u As Integer
                            For u = 0 To oFLPoints.Count - 1
                                Dim oFLPoint As AeccRoadway.AeccFeatureLinePoint = oFLPoints.Item(u)
                                ' Uses a tolerance test, not equality: station 100 matches a point
                                ' at 100.0000004 (difference 4e-7) but not one at 100.000002. A
                                ' feature line with several points inside the tolerance adds one
                                ' entry for each of them.
                                If (Math.Abs(oFLPoint.Station - station) < 1e-6) Then
                                    Dim myarr() As Double = oFLPoint.XYZ
                                    FeaturelinepointsCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5016, -1))
                                    FeaturelinepointsCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5005, oFeatureLine.CodeName))
                                    FeaturelinepointsCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5001, myarr(0)))
                                    FeaturelinepointsCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5001, myarr(1)))
                                    FeaturelinepointsCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5001, myarr(2)))
                                    FeaturelinepointsCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5017, -1))
                                End If
                            Next u
                        Next k
                    Next j
                End If
            Next i
            ' Closes the outer list, so a found corridor with no matching points returns begin and
            ' end only, an empty list.
            FeaturelinepointsCollection.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5017, -1))
        End If
        Return FeaturelinepointsCollection
    End Function
End Class
