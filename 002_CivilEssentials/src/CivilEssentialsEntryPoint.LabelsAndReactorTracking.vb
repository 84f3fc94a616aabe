' Exposes .NET routines to AutoLISP: most receive their arguments as a ResultBuffer, unpack them
' by position into a list of TypedValues, and return a TypedValue or ResultBuffer that LISP reads
' as a string, list or nil. The grid-to-ground routine checks its arguments before passing them to
' GridToGround.ProcessFile. The label routines open Civil 3D labels in a transaction on the active
' drawing and read their anchor locations and profile elevations. The label-group routine turns
' those readings into COGO points, which are kept when the transaction commits. The reactor
' routines wrap ReactorTracker calls and report results as text messages or nested name,
' description and enabled lists, and a last routine draws a temporary vector on screen.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Settings

Partial Public Class CivilEssentialsEntryPoint

#Region "Result Buffer Constants"
    'https://forums.autodesk.com/t5/net/finding-a-stringid-to-pass-to-resultbuffer-to-create-an-apid/td-p/4251057

#End Region

#Region "Grid To Ground"

    ''' <summary>
    ''' Arguments are positional: source XML path, destination XML path, scale factor. Every
    ''' outcome, including validation failures and caught exceptions, comes back as one text
    ''' TypedValue, so the LISP caller always gets a string and must read it to tell success from
    ''' failure.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("ce_GridToGround")>
    Public Function ce_GridToGround(ByVal args As ResultBuffer) As TypedValue
        Dim Civdoc As CivilDocument = CivilApplication.ActiveDocument
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Try

            'Get arguments that are passed by the user
            Dim argarr() = args.AsArray()
            Dim largs As List(Of TypedValue) = argarr.ToList

            'Run Checks on the variables?
            If largs.Count = 0 Then
                Return New TypedValue(DxfCode.Text, "No from xml file provided")
            ElseIf largs.Count = 1 Then
                Return New TypedValue(DxfCode.Text, "No to xml file provided or scale factor")
            ElseIf largs.Count = 2 Then
                Return New TypedValue(DxfCode.Text, "No scale factor provided")
            End If

            'Break out The Args into coherenet Variables
            Dim from_xml_path = largs(0).Value.ToString
            Dim to_xml_path = largs(1).Value.ToString
            Dim scale_factor As String = largs(2).Value.ToString.ToDouble

            'Check if XML Exists
            If Not File.Exists(from_xml_path) Then
                Return New TypedValue(DxfCode.Text, "File does not exist.")
            End If

            ' Whatever ProcessFile returns is wrapped as text and handed straight back to LISP.
            Return New TypedValue(DxfCode.Text, GridToGround.ProcessFile(from_xml_path, to_xml_path, scale_factor))

        Catch ex As System.Exception
            ' Any exception, including failures while unpacking or converting the arguments, is
            ' returned as its message text rather than raised as a LISP error.
            Return New TypedValue(DxfCode.Text, ex.Message)
        End Try
    End Function

#End Region

#Region "DOT NET Function calls for lisp routines"
    ''' <summary>
    ''' Gets the elevations of a label
    ''' </summary>
    ''' <param name="args">A list of arguments to be passed. This may be blank</param>
    ''' <returns></returns>
    <LispFunction("NET_GetLabelProfElev")>
    Public Shared Function NET_GetLabelProfElevCommand(args As ResultBuffer) As ResultBuffer

        'Get arguments that are passed by the user
        Dim argarr() = args.AsArray()
        Dim largs As List(Of TypedValue) = argarr.ToList

        Try


            ' The first argument must be the label's entity name, which arrives as an ObjectId; a
            ' missing argument or a value of another type throws here.
            Dim labelid = CType(largs(0).Value, ObjectId)

            'Get the working drawing
            Dim WorkingDatabase As Database = Core.Application.DocumentManager.MdiActiveDocument.Database


            ' The transaction is used only for reading; returning from inside the Using block
            ' disposes it without a commit, and nothing has been modified under it.
            Using WorkingDatabase.TransactionManager.StartTransaction
                ' The cast throws if the id refers to an object that is not a Label.
                Dim oLabel = CType(labelid.GetObject(OpenMode.ForRead), Label)

                Dim elevs As New ResultBuffer
                ' Each tuple adds a text item from its first value and, unless its second value is
                ' NaN, a real after it, so the result is a flat list such as ("A" 101.5 "B") where
                ' an entry without a real is followed directly by the next text.
                For Each Elev In oLabel.GetProfileElevations
                    ' Convert.ToInt32 turns the DxfCode enum into the integer group code that
                    ' TypedValue takes.
                    elevs.Add(New TypedValue(Convert.ToInt32(DxfCode.Text), Elev.Item1))
                    If Not Double.IsNaN(Elev.Item2) Then elevs.Add(New TypedValue(Convert.ToInt32(DxfCode.Real), Elev.Item2))
                Next

                Return elevs
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        ' Reached only after an AutoCAD runtime exception was caught; LISP then receives nil.
        ' Other exception types propagate to the caller.
        Return New ResultBuffer(New TypedValue(LispDataType.Nil))
    End Function

    ''' <summary>
    ''' Creates COGO points at the anchors of an alignment label group
    ''' </summary>
    ''' <param name="args">A list of arguments to be passed. The first is the label group</param>
    ''' <returns></returns>
    <LispFunction("NET_AlignmentLabelToPoint")>
    Public Shared Function NET_AlignmentLabelToPointCommand(args As ResultBuffer) As ResultBuffer


        'Get arguments that are passed by the user
        Dim argarr() = args.AsArray()
        Dim largs As List(Of TypedValue) = argarr.ToList

        Try


            ' The argument is the label group's entity name; its FeatureId is the alignment used
            ' for every station lookup below.
            Dim labelid = CType(largs(0).Value, ObjectId)

            'Get the working drawing
            Dim WorkingDatabase As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

            Dim pointInfos As New List(Of PointInformation)
            ' Receives one ObjectId per created COGO point, in the same order as pointInfos.
            Dim vargout_Points As New ResultBuffer
            Dim allPoints As New List(Of PointInformation)
            Using trans = WorkingDatabase.TransactionManager.StartTransaction
                Dim oLabelGroup = TryCast(labelid.GetObject(OpenMode.ForWrite), LabelGroup)
                Dim Alignment = TryCast(oLabelGroup.FeatureId.GetObject(OpenMode.ForRead), Alignment)
                'need to determine if a a label exists at a line, curve or spriral
                Dim profileSpots As New List(Of Tuple(Of Double, Double, ProfileEntity))

                ' The label type decides how points are gathered: the spiral, arc, curve, segment
                ' and crossing types listed first, the station-offset type, and any unlisted type
                ' only print a not-supported message and add nothing. The table, tangent,
                ' intersection and geometry-point types, and the vertical geometry-point group,
                ' produce points.
                Select Case oLabelGroup.LabelType
                    Case LabelType.SpiralEntitiesHiLo,
                        LabelType.SpiralEntitiesHiPoint,
                        LabelType.SpiralEntitiesLoPoint,
                        LabelType.ArcEntitiesPob,
                        LabelType.ArcEntitiesPoi,
                        LabelType.ArcEntitiesPoT,
                        LabelType.CurveEntitiesPob,
                        LabelType.CurveEntitiesPoi,
                        LabelType.CurveEntitiesPot,
                        LabelType.CurveIntersection,
                        LabelType.SegmentEndHi,
                        LabelType.SegmentEndLo,
                        LabelType.SegmentEndsHiLo,
                        LabelType.ArcEntitiesGeometryPointLabelGroup,
                        LabelType.SegmentEndsHiLo2,
                        LabelType.SpiralEntitiesGeometryPointLabelGroup,
                        LabelType.CurveEntitiesGeometryPointLabelGroup,
                        LabelType.SegmentSpiralCrossingPoint,
                        LabelType.SpiralIntersection,
                        LabelType.SpiralStartOrEnd,
                        LabelType.SpiralsToReverseCurveCrossingPoint,
                        LabelType.StartOrEndSpiralCrossingPoint,
                        LabelType.StartOrEndCurveCrossingPoint,
                        LabelType.SpiralsToCurveCrossingPoint,
                        LabelType.TangentToReverseCurveCrossingPoint,
                        LabelType.TangentsToCurveCrossingPoint,
                        LabelType.TangentsToSpiralCrossingPoint,
                        LabelType.TangentToSpiralCrossingPoint,
                        LabelType.TangentsToSpiralCrossingPoint,
                        LabelType.LineCurveIntersection,
                        LabelType.SpiralLineIntersection
                        ed.WriteMessage(Constants.vbLf & "Label not supported: " & oLabelGroup.LabelType.ToString)

                    Case LabelType.GeneralStationOffset
                        ed.WriteMessage(Constants.vbLf & "Label not supported: " & oLabelGroup.LabelType.ToString)
                        Exit Select

                    Case LabelType.CurveDataTable,
                        LabelType.LineDataTable,
                        LabelType.SpiralDataTable,
                        LabelType.PointOfIntersection,
                        LabelType.TangentEnd,
                        LabelType.TangentStart,
                        LabelType.ArcGeometryPoints,
                        LabelType.CurveGeometryPoints,
                        LabelType.SpiralGeometryPoints
                        ' For each sub-label the anchor supplies X and Y, the station string
                        ' becomes the description, and the first profile elevation becomes Z; the
                        ' sub-label is also cast to ICommonLabel to read those elevations.
                        For Each TempLabel As LabelGroupSubEntity In oLabelGroup.SubEntities
                            Dim vTempLab = CType(TempLabel, ICommonLabel)
                            Dim TempInfo As New PointInformation

                            TempInfo.Location = TempLabel.AnchorInfo.Location
                            Dim station As Double, offset As Double
                            ' When StationOffsetWithCheck returns False the description reads
                            ' "Station Not Found", but the point is still added with its anchor
                            ' location.
                            If Alignment.StationOffsetWithCheck(TempLabel.AnchorInfo.Location.X, TempLabel.AnchorInfo.Location.Y, station, offset) Then
                                TempInfo.Description = Alignment.GetStationStringWithEquations(station)
                            Else
                                TempInfo.Description = "Station Not Found"
                            End If
                            Dim pElevs = vTempLab.GetProfileElevations  'a list of the profiles in the elevations and their associated values.

                            ' GetFirstElevation reduces the label's list of profile elevations to
                            ' the single value used as the point's Z.
                            TempInfo.Elevation = PointInformation.GetFirstElevation(pElevs)
                            pointInfos.Add(TempInfo)
                        Next


                    ' Vertical geometry-point groups take Z from the profile at the anchor's
                    ' station and append matching profile-station entries to the description.
                    Case LabelType.AlignmentVerticalGeometryPointLabelGroup
                        Dim oVertGrpPointLabelGroup = CType(oLabelGroup, AlignmentVerticalGeometryPointLabelGroup)

                        ' An invalid vertical alignment id jumps to missing_PVI at the end of this
                        ' case, so the loop is skipped and the group yields no points.
                        If Not oVertGrpPointLabelGroup.VerticalAlignment.IsValid Then GoTo missing_PVI
                        Dim oAlignmentProf = CType(oVertGrpPointLabelGroup.VerticalAlignment.GetObject(OpenMode.ForRead), Profile)
                        ' Read once before the loop and matched against each sub-label's station
                        ' below.
                        Dim VertAlignmentPVIs = oAlignmentProf.GetProfileStations
                        For Each TempLabel As LabelGroupSubEntity In oLabelGroup.SubEntities
                            Dim vTempLab = CType(TempLabel, ICommonLabel)
                            Dim TempInfo As New PointInformation

                            TempInfo.Location = TempLabel.AnchorInfo.Location
                            Dim station As Double, offset As Double
                            If Alignment.StationOffsetWithCheck(TempLabel.AnchorInfo.Location.X, TempLabel.AnchorInfo.Location.Y, station, offset) Then
                                TempInfo.Description = Alignment.GetStationStringWithEquations(station)
                            Else
                                TempInfo.Description = "Station Not Found"
                            End If

                            Dim pElevs = vTempLab.GetProfileElevations  'a list of the profiles in the elevations and their associated values.

                            TempInfo.Elevation = PointInformation.GetFirstElevation(pElevs)

                            'Check for PVIs at this point
                            If Alignment.StationOffsetWithCheck(TempLabel.AnchorInfo.Location.X, TempLabel.AnchorInfo.Location.Y, station, offset) Then
                                If CType(oLabelGroup, AlignmentVerticalGeometryPointLabelGroup).VerticalAlignment.IsValid Then
                                    If oAlignmentProf.StartingStation <= station And station <= oAlignmentProf.EndingStation Then
                                        TempInfo.Elevation = oAlignmentProf.ElevationAt(station)
                                    Else
                                        TempInfo.Elevation = 0
                                    End If
                                Else
                                    TempInfo.Elevation = 0
                                End If
                            Else
                                TempInfo.Elevation = 0
                            End If

                            ' Only entries whose first item equals the station exactly are kept,
                            ' so a station that differs by any rounding matches nothing. The
                            ' second items of the matches are joined with commas after the
                            ' description, giving for example "desc X, Y"; with no match the
                            ' description only gains a trailing space.
                            Dim PVIListPOints = (From p In VertAlignmentPVIs Where p.Item1 = station).ToList
                            Dim PointsToStation = (From p In PVIListPOints Select p.Item2).ToList 'ok so here I know that this point (Label) is on a station.
                            TempInfo.Description = TempInfo.Description & " " & String.Join(", ", PointsToStation) ' added description
                            pointInfos.Add(TempInfo)
                        Next
missing_PVI:
                    Case Else
                        ed.WriteMessage(Constants.vbLf & "Label not supported: " & oLabelGroup.LabelType.ToString)
                        Exit Select

                End Select
                Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
                For Each pointInfo In pointInfos
                    ' Each point uses the gathered X, Y and elevation and the description as its
                    ' raw description, and passes True so it takes the next available point
                    ' number.
                    Dim vartemppoint As ObjectId = civDoc.CogoPoints.Add(New Point3d(pointInfo.Location.X, pointInfo.Location.Y, pointInfo.Elevation), pointInfo.Description, True)

                    vargout_Points.Add(New TypedValue(LispDataType.ObjectId, vartemppoint))
                Next
                ' The commit keeps the new COGO points; an exception before this line disposes the
                ' transaction and discards them.
                trans.Commit()
            End Using
            ' LISP receives the new points' entity names, with no entries when the label type was
            ' not supported.
            Return vargout_Points

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        ' Reached only after a caught AutoCAD runtime exception; the result is nil.
        Return New ResultBuffer(New TypedValue(LispDataType.Nil))
    End Function


    ''' <summary>
    ''' Adds a reactor classification name to the reactor tracker dictionary
    ''' </summary>
    ''' <param name="args">A list of arguments. Form (ReactorTracker:AddReactor "ReactorName" "Reactor Description" True/False)</param>
    ''' <returns></returns>
    <LispFunction("NET_AddReactorToTracker")>
    Public Shared Function NET_AddReactorToTrackerCommand(args As ResultBuffer) As ResultBuffer
        Dim vargout As New ResultBuffer

        'Get arguments that are passed by the user
        Dim argarr() = args.AsArray()
        Dim largs As List(Of TypedValue) = argarr.ToList

        Try
            ' The name is required. The description defaults to an empty string, and the enabled
            ' flag is passed as Nothing when the third argument is absent.
            Dim ReactorName = CType(largs(0).Value, String)
            Dim ReactorDescription = If(largs.Count > 1, CType(largs(1).Value, String), "")
            Dim ReactorEnabled As Boolean? = If(largs.Count > 2, CBool(largs(2).Value), CType(Nothing, Boolean?))

            ' The outcome is reported only as text naming the reactor; a False from
            ' TryAddReactorClassification gives the "Not added!" message.
            If (ReactorTracker.TryAddReactorClassification(ReactorName, ReactorDescription, ReactorEnabled)) Then
                vargout.Add(New TypedValue(LispDataType.Text, $"{ReactorName} Reactor Entry Added"))
            Else
                vargout.Add(New TypedValue(LispDataType.Text, $"{ReactorName} Not added!"))
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions become an "Error:" message; other exception types,
            ' such as an index error from a missing first argument, propagate to LISP.
            vargout.Add(New TypedValue(LispDataType.Text, $"Error: {ex.Message}"))
        End Try
        Return vargout
    End Function

    ''' <summary>
    ''' Gets the reactor names in the ReactorTracker Dictionary
    ''' </summary>
    ''' <param name="args">A list of arguments</param>
    ''' <returns></returns>
    <LispFunction("NET_GetReactorsToTrack")>
    Public Shared Function NET_GetReactorsToTrackCommand(args As ResultBuffer) As ResultBuffer
        Dim vargout As New ResultBuffer

        Try

            Dim Reactors As List(Of ReactorClassification)
            ' Each reactor becomes its own nested list, so LISP receives ((name description flag)
            ' ...). On failure a single message string is returned instead, so callers must check
            ' which shape they got.
            If ReactorTracker.TryGetReactorClassifications(Reactors) Then
                For Each Reactor In Reactors
                    vargout.Add(New TypedValue(LispDataType.ListBegin))
                    vargout.Add(New TypedValue(LispDataType.Text, Reactor.Name))
                    vargout.Add(New TypedValue(LispDataType.Text, Reactor.Description))
                    vargout.Add(New TypedValue(290, Reactor.IsEnabled)) 'bool value
                    vargout.Add(New TypedValue(LispDataType.ListEnd))
                Next
            Else
                vargout.Add(New TypedValue(LispDataType.Text, "Not able to retrieve reactors!"))
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            vargout.Add(New TypedValue(LispDataType.Text, "Error: " & ex.Message))
        End Try
        Return vargout
    End Function

    ''' <summary>
    ''' Gets a reactor named in the reactortracker dictionary
    ''' </summary>
    ''' <param name="args">A list of arguments</param>
    ''' <returns></returns>
    <LispFunction("NET_GetReactorToTrack")>
    Public Shared Function NET_GetReactorToTrackCommand(args As ResultBuffer) As ResultBuffer
        Dim vargout As New ResultBuffer

        Dim argarr() = args.AsArray()
        Dim largs As List(Of TypedValue) = argarr.ToList

        Try
            ' The name is taken from the last argument, so a call with the name alone works, as
            ' does one with a first argument before it.
            Dim ReactorName = largs(largs.Count - 1).Value.ToString

            Dim Reactor As ReactorClassification
            ' The result is one nested list (name description flag), or a message string when the
            ' name cannot be retrieved.
            If ReactorTracker.TryGetReactorClassification(ReactorName, Reactor) Then
                vargout.Add(New TypedValue(LispDataType.ListBegin))
                vargout.Add(New TypedValue(LispDataType.Text, Reactor.Name))
                vargout.Add(New TypedValue(LispDataType.Text, Reactor.Description))
                vargout.Add(New TypedValue(290, Reactor.IsEnabled)) 'bool value
                vargout.Add(New TypedValue(LispDataType.ListEnd))
            Else
                vargout.Add(New TypedValue(LispDataType.Text, "Not able to retrieve reactors!"))
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            vargout.Add(New TypedValue(LispDataType.Text, "Error: " & ex.Message))
        End Try
        Return vargout
    End Function
    ''' <summary>
    ''' Sets whether classified reactors are active or not
    ''' </summary>
    ''' <param name="args">A list of arguments in the pattern (Name Boolean)</param>
    ''' <returns></returns>
    <LispFunction("NET_SetReactorsEnabledStatus")>
    Public Shared Function NET_SetReactorsEnabledStatusCommand(args As ResultBuffer) As ResultBuffer
        Dim vargout As New ResultBuffer

        'Get arguments that are passed by the user
        Dim argarr() = If(args Is Nothing, New TypedValue() {}, args.AsArray())
        ' A call with no arguments gives a Nothing buffer, which becomes an empty list;
        ' SetReactorStatus is then called with no pairs and "Success" is still returned.
        Dim largs As List(Of TypedValue) = argarr.ToList


        Try
            Dim reactorstatus As New List(Of Tuple(Of String, Boolean))
            ' Arguments are read as name and flag pairs, and with an odd count the last value is
            ' ignored: five arguments give pairs at indexes 0-1 and 2-3.
            For x = 0 To largs.Count - 2 Step 2
                reactorstatus.Add(New Tuple(Of String, Boolean)(largs(x).Value.ToString, CBool(largs(x + 1).Value)))
            Next

            ' All pairs are parsed before this single call, so a flag value that CBool cannot
            ' convert stops the whole update before any status is passed on.
            ReactorTracker.SetReactorStatus(reactorstatus)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            vargout.Add(New TypedValue(LispDataType.Text, "Error: " & ex.Message))
            Return vargout
        End Try

        ' "Success" is returned whenever SetReactorStatus completes without an AutoCAD runtime
        ' exception.
        vargout.Add(New TypedValue(LispDataType.Text, "Success"))
        Return vargout
    End Function

    ''' <summary>
    ''' Shows interface to change which reactors are watched for processing
    ''' </summary>
    ''' <param name="args">Any active trigger words to watch for. Should be blank</param>
    <LispFunction("NET_ShowReactors")>
    Public Shared Function NET_ShowReactorsCommand(args As ResultBuffer) As ResultBuffer
        Dim vargout As New ResultBuffer
        Try


            ' Defaults to an empty string when no argument is supplied; only the first argument is
            ' used, and its value is assigned as text.
            Dim activeTriggers = ""

            If Not args Is Nothing Then
                Dim currentTypes = args.AsArray().ToList
                If currentTypes.Count > 0 Then activeTriggers = currentTypes(0).Value
            End If


            ' "Success" is reported only once ChangeReactors returns without an AutoCAD runtime
            ' exception.
            ReactorTracker.ChangeReactors(activeTriggers)


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            vargout.Add(New TypedValue(LispDataType.Text, "Error: " & ex.Message))
            Return vargout
        End Try

        vargout.Add(New TypedValue(LispDataType.Text, "Success"))
        Return vargout
    End Function

    ''' <summary>
    ''' Expects two points and draws a temporary vector between them in color 1 without
    ''' highlighting; the vector is not added to the drawing. Any exception is swallowed, and LISP
    ''' receives nil in every case.
    ''' </summary>
    <LispFunction("NET_GRDraw")>
    Public Shared Function NET_GRDraw(ByVal args As ResultBuffer) As ResultBuffer
        Try

            'How we get the arguments into the program from lisp. Pay attention to the list structure
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor


            'Get arguments that are passed by the user
            Dim largs As List(Of TypedValue) = args.AsArray.ToList
            Dim Pt1 = CType(largs.Item(0).Value, Autodesk.AutoCAD.Geometry.Point3d)
            Dim Pt2 = CType(largs.Item(1).Value, Autodesk.AutoCAD.Geometry.Point3d)
            ed.DrawVector(Pt1, Pt2, 1, False)
            ' UpdateScreen makes the vector show at once instead of at the next redraw.
            ed.UpdateScreen()
        Catch ex As System.Exception

        End Try
        Return Nothing
    End Function
#End Region

End Class
