' Exposes AutoLISP-callable functions that connect LISP code to Civil 3D. They set the station
' offset label style in a command's settings, convert a file from grid to ground by a scale
' factor, read profile elevations from a label, turn alignment label anchors into COGO points, and
' add or read reactor tracking entries. Each function unpacks its ResultBuffer arguments by
' position and packs its result back as TypedValues. Functions that touch drawing objects or
' settings do so inside a transaction on the active document's database. The instance functions
' report problems as text, the two Shared label functions return an RTNIL buffer on any exception,
' and the reactor functions return either list data or a message.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Settings
Partial Public Class CivilEssentialsEntryPoint


    Public Const RTENAME As Integer = 5006
    Public Const RTLB As Integer = 5016
    Public Const RTLE As Integer = 5017
    ''' <summary>
    ''' Only RTNIL is used in this file: its type code forms the one-value buffer that the Shared
    ''' label functions return when anything in their Try block throws.
    ''' </summary>
    Public Const RTNIL As Integer = 5019

#Region "Labels"


    ''' <summary>
    ''' Updates the command settings for the cmdAddAlignmentOffLbl
    ''' </summary>
    ''' <param name="args">Lisp parameters (contains style name to set for the command)</param>
    ''' <returns></returns>
    <LispFunction("ce_UpdateAddStationOffsetLabelCommandSettings")>
    Public Function ce_UpdateAddStationOffsetLabelCommandSettings(args As ResultBuffer) As TypedValue
        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim acEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim argsTyped = args.AsArray.ToList

        ' Only the first argument is read, and any extra arguments are ignored.
        If argsTyped.Count = 0 Then
            Return New TypedValue(DxfCode.Text, "No style names provided")
        End If

        Dim style As String = argsTyped.Item(0).Value.ToString()

        Dim settings As SettingsCmdAddAlignmentOffLbl = civDoc.Settings.GetSettings(Of SettingsCmdAddAlignmentOffLbl)
        ' The settings object is viewed as SettingsAlignment to reach StyleSettings, where the
        ' station offset label style lives. The change goes to the document's command settings,
        ' not to any existing label.
        Dim propHost As SettingsAlignment = settings

        Using tr As Transaction = acCurDb.TransactionManager.StartTransaction

            ' Returning here disposes the transaction without a commit, so a missing style changes
            ' nothing and the caller gets the message text.
            If Not civDoc.Styles.LabelStyles.AlignmentLabelStyles.StationOffsetLabelStyles.Contains(style) Then
                Return New TypedValue(DxfCode.Text, "Curve label style not found!")
            End If
            Dim value As String = propHost.StyleSettings.StationOffsetLabelStyle.Value
            propHost.StyleSettings.StationOffsetLabelStyle.Value = style

            tr.Commit()
        End Using

        ' An empty TypedValue marks success, while every failure path returns descriptive text
        ' instead.
        Return New TypedValue()
    End Function


    <LispFunction("ce_GridToGround")>
    Public Function ce_GridToGround(args As ResultBuffer) As TypedValue
        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim acEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database

        Try
            Dim argsTyped = args.AsArray.ToList

            ' The three count checks run in order, so the message names the first missing
            ' argument. Arguments past the third are ignored.
            If argsTyped.Count = 0 Then
                Return New TypedValue(DxfCode.Text, "No from xml file provided")
            End If
            If argsTyped.Count = 1 Then
                Return New TypedValue(DxfCode.Text, "No to xml file provided or scale factor")
            End If
            If argsTyped.Count = 2 Then
                Return New TypedValue(DxfCode.Text, "No scale factor provided")
            End If

            Dim fromFileName As String = argsTyped.Item(0).Value.ToString()
            Dim toFileName As String = argsTyped.Item(1).Value.ToString()
            Dim scaleFactor As String = argsTyped.Item(2).Value.ToString().ToDouble

            ' Only the source file is checked here. Anything ProcessFile throws comes back to LISP
            ' as the exception message.
            If Not System.IO.File.Exists(fromFileName) Then
                Return New TypedValue(DxfCode.Text, "File does not exist.")
            End If

            ' Whatever text ProcessFile returns is passed through to the caller unchanged.
            Return New TypedValue(DxfCode.Text, GridToGround.ProcessFile(fromFileName, toFileName, scaleFactor))
        Catch ex As System.Exception
            Return New TypedValue(DxfCode.Text, ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Gets the label profile elevations of a selected profile label.
    ''' </summary>
    ''' <param name="args">ResultBuffer: ObjectId of profile label</param>
    ''' <returns>ResultBuffer of profile elevations.</returns>
    <LispFunction("NET_GetLabelProfElev")>
    Public Shared Function NET_GetLabelProfElevCommand(args As ResultBuffer) As ResultBuffer
        Dim argsTyped As List(Of TypedValue) = args.AsArray.ToList

        Try
            ' The first argument must be an ObjectId of a label. Any other value, or no argument
            ' at all, throws and ends in the nil result.
            Dim id As ObjectId = argsTyped(0).Value
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database

            Using trans As Transaction = db.TransactionManager.StartTransaction
                Dim labelGroup As Label = id.GetObject(OpenMode.ForRead)

                Dim resultBuffer As New ResultBuffer
                Dim labelProfs As List(Of Tuple(Of String, Double)) = LabelExtensions.GetProfileElevations(labelGroup)
                ' Each entry becomes a text name followed by its real elevation, but a NaN
                ' elevation is left out, so the buffer is not strictly paired. For example,
                ' entries ("EG", 100.5) and ("FG", NaN) give "EG" 100.5 "FG".
                For Each tup As Tuple(Of String, Double) In labelProfs
                    resultBuffer.Add(New TypedValue(Convert.ToInt32(DxfCode.Text), tup.Item1))
                    If Not Double.IsNaN(tup.Item2) Then
                        resultBuffer.Add(New TypedValue(Convert.ToInt32(DxfCode.Real), tup.Item2))

                    End If
                Next

                ' Returning inside Using disposes the uncommitted transaction, which is enough
                ' here because the label was only read.
                Return resultBuffer
            End Using
        Catch ex As Exception

        End Try

        ' Reached only after an exception, which is swallowed without any message.
        Return New ResultBuffer(New TypedValue(CivilEssentialsEntryPoint.RTNIL))
    End Function

    <LispFunction("NET_AlignmentLabelToPoint")>
    Public Shared Function NET_AlignmentLabelToPointCommand(args As ResultBuffer) As ResultBuffer
        Dim argsTyped As List(Of TypedValue) = args.AsArray.ToList


        Try
            Dim id As ObjectId = argsTyped(0).Value

            Dim tr As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim acedx As Editor = Application.DocumentManager.MdiActiveDocument.Editor

            Dim points As New List(Of PointInformation)


            Dim returnValue As New ResultBuffer

            Dim info As New List(Of PointInformation)
            Using trans As Transaction = tr.TransactionManager.StartTransaction
                ' The label must be a LabelGroup whose FeatureId is an alignment. Station and
                ' offset for every anchor are measured on that alignment.
                Dim label As LabelGroup = TryCast(id.GetObject(OpenMode.ForWrite), LabelGroup)
                Dim align As Alignment = TryCast(label.FeatureId.GetObject(OpenMode.ForRead), Alignment)

                ' get profile of label
                Dim profData As New List(Of Tuple(Of Double, Double, ProfileEntity))
                ' The label type's numeric value picks the branch. Types 6 to 8 and 10 to 13 take
                ' elevations from the label itself, and 9 takes them from the label's vertical
                ' alignment profile. Every other value only writes a message, leaving info empty,
                ' so no points are made and an empty buffer is returned.
                Select Case CInt(label.LabelType)
                    Case 0 To 5, 14 To 52
                        acedx.WriteMessage(vbLf & "Label not supported: " & label.LabelType.ToString)
                    Case 53
                        acedx.WriteMessage(vbLf & "Label not supported: " & label.LabelType.ToString)
                    Case 6 To 8, 10 To 13
                        ' Each sub-entity yields one point, placed at its anchor's X and Y.
                        For Each [sub] As LabelGroupSubEntity In label.SubEntities
                            Dim pt As New PointInformation
                            pt.Location = [sub].AnchorInfo.Location

                            Dim station As Double
                            Dim offset As Double
                            ' When the anchor does not project onto the alignment, the description
                            ' is the fixed text instead of a station string.
                            If align.StationOffsetWithCheck([sub].AnchorInfo.Location.X, [sub].AnchorInfo.Location.Y, station, offset) Then
                                pt.Description = align.GetStationStringWithEquations(station)
                            Else
                                pt.Description = "Station Not Found"
                            End If

                            Dim elevations As List(Of Tuple(Of String, Double)) = LabelExtensions.GetProfileElevations([sub])
                            ' GetFirstElevation picks one value from the label's elevation list to
                            ' be the point's Z.
                            pt.Elevation = PointInformation.GetFirstElevation(elevations)
                            info.Add(pt)
                        Next
                    Case 9
                        Dim vertLabel As AlignmentVerticalGeometryPointLabelGroup = TryCast(label, AlignmentVerticalGeometryPointLabelGroup)
                        ' If the vertical alignment id is not valid, the loop is skipped and this
                        ' label yields no points.
                        If vertLabel.VerticalAlignment.IsValid Then
                            Dim prof As Profile = TryCast(vertLabel.VerticalAlignment.GetObject(OpenMode.ForRead), Profile)
                            ' Profile stations are read once per label and matched against each
                            ' sub-entity's station below.
                            Dim profStations As List(Of Tuple(Of Double, String)) = ProfileExtensions.GetProfileStations(prof)
                            For Each [sub] As LabelGroupSubEntity In label.SubEntities
                                Dim station As Double
                                Dim offset As Double
                                Dim pt As New PointInformation
                                pt.Location = [sub].AnchorInfo.Location
                                If align.StationOffsetWithCheck([sub].AnchorInfo.Location.X, [sub].AnchorInfo.Location.Y, station, offset) Then
                                    pt.Description = align.GetStationStringWithEquations(station)
                                Else
                                    pt.Description = "Station Not Found"
                                End If

                                Dim elevations As List(Of Tuple(Of String, Double)) = LabelExtensions.GetProfileElevations([sub])
                                pt.Elevation = PointInformation.GetFirstElevation(elevations)

                                ' The elevation read from the label is replaced by the profile
                                ' elevation. A station outside the profile, or any station off
                                ' the alignment, gives elevation 0.
                                If align.StationOffsetWithCheck([sub].AnchorInfo.Location.X, [sub].AnchorInfo.Location.Y, station, offset) Then
                                    If prof.StartingStation <= station And station <= prof.EndingStation Then
                                        pt.Elevation = prof.ElevationAt(station)
                                    Else
                                        pt.Elevation = 0
                                    End If
                                Else
                                    pt.Elevation = 0
                                End If

                                ' Names of profile stations within 0.001 of the anchor station are
                                ' appended. For example, an anchor at 1250.0004 matches a profile
                                ' station at 1250.0 (difference 0.0004) and adds its name. With no
                                ' match the join is empty and the description ends in a space.
                                Dim stationNames As List(Of String) = profStations.Where(Function(ps) Math.Abs(ps.Item1 - station) < 0.001).Select(Function(p) p.Item2).ToList
                                pt.Description &= " " & String.Join(", ", stationNames)
                                info.Add(pt)
                            Next
                        End If
                    Case Else
                        acedx.WriteMessage(vbLf & "Label not supported: " & label.LabelType.ToString)

                End Select

                Dim doc As CivilDocument = CivilApplication.ActiveDocument

                ' Each collected point becomes a COGO point with the computed elevation as Z and
                ' the description as its text. Its ObjectId is returned to LISP in the same order
                ' as the sub-entities.
                For Each pt As PointInformation In info
                    Dim pointEnt As ObjectId = doc.CogoPoints.Add(New Point3d(pt.Location.X, pt.Location.Y, pt.Elevation), pt.Description, True)
                    returnValue.Add(New TypedValue(CInt(LispDataType.ObjectId), pointEnt))
                Next

                ' Commit makes the new COGO points permanent. If anything above throws, the
                ' transaction is disposed without a commit and points added so far are not kept.
                trans.Commit()

            End Using


            Return returnValue
        Catch ex As Exception
        End Try

        ' Any exception in the label handling ends here with the nil result and no message to the
        ' editor.
        Return New ResultBuffer(New TypedValue(CivilEssentialsEntryPoint.RTNIL))

    End Function

    ''' <summary>
    ''' Adds the given eventname to the event tracker.
    ''' </summary>
    ''' <param name="args">String name of reactor.</param>
    ''' <returns></returns>
    <LispFunction("NET_AddReactorToTracker")>
    Public Shared Function NET_AddReactorToTrackerCommand(args As ResultBuffer) As ResultBuffer
        Dim argsTyped As List(Of TypedValue) = args.AsArray.ToList
        Dim returnBuffer As New ResultBuffer()

        Try

            Dim name As String = argsTyped(0).Value
            ' Description and enable flag are optional by position. A missing description becomes
            ' an empty string and a missing flag is passed as Nothing, leaving its handling to
            ' TryAddReactorClassification.
            Dim description As String = If(argsTyped.Count > 1, argsTyped(1).Value, "")
            Dim enable As Boolean? = If(argsTyped.Count > 2, argsTyped(2).Value, Nothing)

            ' Whether the entry is added, rejected or errors, the buffer holds exactly one text
            ' message.
            If ReactorTracker.TryAddReactorClassification(name, description, enable) Then
                returnBuffer.Add(New TypedValue(LispDataType.Text, name & " Reactor Entry Added"))

            Else
                returnBuffer.Add(New TypedValue(LispDataType.Text, name & " Not added!"))
            End If
        Catch ex As Exception
            returnBuffer.Add(New TypedValue(LispDataType.Text, "Error: " & ex.Message))
        End Try

        Return returnBuffer
    End Function

    ''' <summary>
    ''' Gets all the reactors to track
    ''' </summary>
    ''' <param name="args">none</param>
    ''' <returns>list of reactor info</returns>
    ''' <remarks></remarks>
    <LispFunction("NET_GetReactorsToTrack")>
    Public Shared Function NET_GetReactorsToTrackCommand(args As ResultBuffer) As ResultBuffer

        ' The args parameter is never read, so any arguments are ignored.
        Dim returnBuffer As New ResultBuffer()
        Try
            Dim reactorClassifications As List(Of ReactorClassification)
            If ReactorTracker.TryGetReactorClassifications(reactorClassifications) Then
                ' Each classification is written as a nested list of name, description and enabled
                ' flag. For two classifications the buffer holds two such lists of three values
                ' each, and an empty collection gives an empty buffer.
                For Each reactorClassification As ReactorClassification In reactorClassifications
                    returnBuffer.Add(New TypedValue(LispDataType.ListBegin))
                    returnBuffer.Add(New TypedValue(LispDataType.Text, reactorClassification.Name))
                    returnBuffer.Add(New TypedValue(LispDataType.Text, reactorClassification.Description))
                    ' The enabled flag is sent with type code 290 rather than a LispDataType
                    ' member.
                    returnBuffer.Add(New TypedValue(290, reactorClassification.IsEnabled))
                    returnBuffer.Add(New TypedValue(LispDataType.ListEnd))
                Next
            Else
                returnBuffer.Add(New TypedValue(LispDataType.Text, "Not able to retrieve reactors!"))

            End If
        Catch ex As Exception
            returnBuffer.Add(New TypedValue(LispDataType.Text, "Error: " & ex.Message))
        End Try
        Return returnBuffer
    End Function
    ''' <summary>
    ''' Gets the reactors to track
    ''' </summary>
    ''' <param name="args">On position should be the name of the reactor</param>
    ''' <returns>list of reactor info</returns>
    ''' <remarks></remarks>
    <LispFunction("NET_GetReactorToTrack")>
    Public Shared Function NET_GetReactorToTrackCommand(args As ResultBuffer) As ResultBuffer
        Dim argsTyped As List(Of TypedValue) = args.AsArray.ToList
        Dim returnBuffer As New ResultBuffer()
        Dim reactorClassification As ReactorClassification
        Try
            ' The name is read from the last argument, so a call with the name alone works, as
            ' does one with a first argument before it. A call with no arguments throws and
            ' returns error text.
            If ReactorTracker.TryGetReactorClassification(argsTyped(argsTyped.Count - 1).Value.ToString, reactorClassification) Then
                ' The single match uses the same three-item list layout as NET_GetReactorsToTrack,
                ' so callers can parse both results the same way.
                returnBuffer.Add(New TypedValue(LispDataType.ListBegin))
                returnBuffer.Add(New TypedValue(LispDataType.Text, reactorClassification.Name))
                returnBuffer.Add(New TypedValue(LispDataType.Text, reactorClassification.Description))
                returnBuffer.Add(New TypedValue(290, reactorClassification.IsEnabled))
                returnBuffer.Add(New TypedValue(LispDataType.ListEnd))
            Else
                ' A name with no entry gets the same failure text as the list function.
                returnBuffer.Add(New TypedValue(LispDataType.Text, "Not able to retrieve reactors!"))
            End If
        Catch ex As Exception
            returnBuffer.Add(New TypedValue(LispDataType.Text, "Error: " & ex.Message))
        End Try
        Return returnBuffer
    End Function

#End Region

End Class
