' Places station-elevation labels in every profile view that shows a superimposed profile. The
' labels sit at the vertical-curve points and grade breaks of the source profile named by the
' superimposed profile's DataSourceId. FillCmdSettings must run first: it fills cmdSettings from
' the UI values and resolves style names to ObjectIds. RunCommand then walks each view and each
' source PVI, maps each station to a point on the source alignment and from there to a station on
' the superimposed alignment, creates a label and records a link. UpdateLabel later uses one
' stored link to recompute that position and move the label through UpdateLabelLocation.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Public Class SuperimposedLabelsCommand
    ''' <summary>
    ''' Shared state between FillCmdSettings, which writes it, and RunCommand, which only reads it.
    ''' The style and marker ObjectIds are valid only after FillCmdSettings has resolved them.
    ''' </summary>
    Public cmdSettings As New SuperimposedLabelsSettings

    ''' <summary>
    ''' Creates all the labels according to the given settings
    ''' </summary>
    Public Function RunCommand() As String
        ' Returns "Success" or the message of any exception. A missing profile or alignment makes
        ' TryCast return Nothing, the next member access throws, and the caller receives that
        ' exception's message instead of an error.
        Try
            Dim ret As String = "Success"
            ' Every GetObject below opens through this transaction. Disposing it without Commit,
            ' whether from an exception or a profile with no data source, aborts it and discards
            ' any labels created so far.
            Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                'Open the superimposed profile
                Dim superImposedProfile As Profile = TryCast(cmdSettings.profileObjId.GetObject(OpenMode.ForWrite), Profile)
                ' A Null DataSourceId means there is no source profile, so nothing is labelled or
                ' committed. "Success" is still returned in that case.
                Dim sourceProfileObjId As ObjectId = superImposedProfile.DataSourceId
                If sourceProfileObjId <> ObjectId.Null Then
                    'We have a valid profile!
                    Dim sourceProfile As Profile = TryCast(sourceProfileObjId.GetObject(OpenMode.ForRead), Profile)
                    'We need all the Profile Views showing this profile to loop over
                    Dim showingProfileViews As List(Of ProfileView) = superImposedProfile.GetProfileViewsShowingMe
                    Dim superImposedProfileAlignment As Alignment
                    Dim sourceProfileAlignment As Alignment
                    Dim station As Double
                    Dim offset As Double
                    Dim x As Double
                    Dim y As Double

                    'Remember that the vertical curves should be done as a whole!
                    Dim linkOrderNumber As Integer = 0

                    ' Labels are created separately in each view. The superimposed alignment is
                    ' taken from the view's AlignmentId, so the stations are measured along the
                    ' alignment that view is drawn for.
                    For Each p As ProfileView In showingProfileViews
                        superImposedProfileAlignment = TryCast(p.AlignmentId.GetObject(OpenMode.ForRead), Alignment)
                        ' This is the same source alignment on every pass; each view only needs it
                        ' to turn source stations into plan XY.
                        sourceProfileAlignment = TryCast(sourceProfile.AlignmentId.GetObject(OpenMode.ForRead), Alignment)
                        ' Resetting to 0 for each view keeps the number equal to the PVI's index
                        ' in sourceProfile.PVIs. UpdateLabel relies on that index to find the same
                        ' PVI again.
                        linkOrderNumber = 0

                        For Each pvi As ProfilePVI In sourceProfile.PVIs
                            Dim pviType As ProfileEntityType = pvi.PVIType
                            Select Case pviType
                                ' Any PVI with a vertical curve, whether circular or parabolic, is
                                ' labelled at fractions of the station span between the curve's
                                ' start and end.
                                Case ProfileEntityType.Circular, ProfileEntityType.ParabolaSymmetric, ProfileEntityType.ParabolaAsymmetric
                                    'Vertical curve?
                                    'According to user settings we will label here the Beginning, 1/4, 1/2, 3/4 or ending point of the vertical curve
                                    'Unfortunately we don't have a mean to calculate the curve length of the *Alignment* (so exact to the centimeter, or in some cases only the sourceProfile) so the 1/4 etc. are the 1/4 of the Vertical Curve Length, Not curve length and certainly not arc length.
                                    Dim curveSta As Double
                                    Dim curveElev As Double
                                    ' BVC takes the elevation from VerticalCurve.StartElevation,
                                    ' while the other curve points ask the source profile with
                                    ' ElevationAt. Each point is mapped to XY at offset 0 on the
                                    ' source alignment, then to a station on the superimposed
                                    ' alignment. Only that station is used; the offset is ignored.
                                    ' A label and link are made only when the XY projects onto the
                                    ' superimposed alignment.
                                    If cmdSettings.shouldLabelBVC Then
                                        'Default the point to the Start Station and Elevation of the Vertical curve
                                        curveSta = pvi.VerticalCurve.StartStation
                                        curveElev = pvi.VerticalCurve.StartElevation

                                        'Get the X/Y point in the SOURCE Alignment
                                        sourceProfileAlignment.PointLocationWithCheck(curveSta, 0, x, y)

                                        'Get STA and OFFSET of the X/Y point in the SUPERIMPOSED Alignment
                                        If superImposedProfileAlignment.StationOffsetWithCheck(x, y, station, offset) Then
                                            'Create a label for the SUPERIMPOSED Profile
                                            Dim objId As ObjectId = StationElevationLabel.Create(p.ObjectId, cmdSettings.labelBVCStyleObjId, cmdSettings.labelBVCMarkerStyleObjId, station, pvi.VerticalCurve.StartElevation)

                                            'Create a link
                                            CreateDynamicLink(sourceProfileObjId, superImposedProfile.ObjectId, objId, SuperImposedLabelLinkedItem.SuperImposedLabelType.BVC, linkOrderNumber)
                                        End If
                                    End If

                                    If cmdSettings.shouldLabel14VC Then
                                        curveSta = pvi.VerticalCurve.StartStation
                                        ' For example, a curve starting at 100 and ending at 180
                                        ' gives 100 + 0.25 × 80 = 120.
                                        curveSta += 0.25 * (pvi.VerticalCurve.EndStation - pvi.VerticalCurve.StartStation)
                                        curveElev = sourceProfile.ElevationAt(curveSta)

                                        'Get the X/Y point in the SOURCE Alignment
                                        sourceProfileAlignment.PointLocationWithCheck(curveSta, 0, x, y)

                                        'Get STA and OFFSET of the X/Y point in the SUPERIMPOSED Alignment
                                        If superImposedProfileAlignment.StationOffsetWithCheck(x, y, station, offset) Then
                                            'Create a label for the SUPERIMPOSED Profile
                                            Dim objId As ObjectId = StationElevationLabel.Create(p.ObjectId, cmdSettings.label14VCStyleObjId, cmdSettings.label14VCMarkerStyleObjId, station, curveElev)

                                            'Create a link
                                            CreateDynamicLink(sourceProfileObjId, superImposedProfile.ObjectId, objId, SuperImposedLabelLinkedItem.SuperImposedLabelType.VC14, linkOrderNumber)
                                        End If
                                    End If
                                    If cmdSettings.shouldLabelMVC Then
                                        curveSta = pvi.VerticalCurve.StartStation
                                        ' For the same curve, 100 + 0.5 × 80 = 140.
                                        curveSta += 0.5 * (pvi.VerticalCurve.EndStation - pvi.VerticalCurve.StartStation)
                                        curveElev = sourceProfile.ElevationAt(curveSta)

                                        'Get the X/Y point in the SOURCE Alignment
                                        sourceProfileAlignment.PointLocationWithCheck(curveSta, 0, x, y)

                                        'Get STA and OFFSET of the X/Y point in the SUPERIMPOSED Alignment
                                        If superImposedProfileAlignment.StationOffsetWithCheck(x, y, station, offset) Then
                                            'Create a label for the SUPERIMPOSED Profile
                                            Dim objId As ObjectId = StationElevationLabel.Create(p.ObjectId, cmdSettings.labelMVCStyleObjId, cmdSettings.labelMVCMarkerStyleObjId, station, curveElev)

                                            'Create a link
                                            CreateDynamicLink(sourceProfileObjId, superImposedProfile.ObjectId, objId, SuperImposedLabelLinkedItem.SuperImposedLabelType.MVC, linkOrderNumber)
                                        End If
                                    End If
                                    If cmdSettings.shouldLabel34VC Then
                                        curveSta = pvi.VerticalCurve.StartStation
                                        ' For the same curve, 100 + 0.75 × 80 = 160.
                                        curveSta += 0.75 * (pvi.VerticalCurve.EndStation - pvi.VerticalCurve.StartStation)
                                        curveElev = sourceProfile.ElevationAt(curveSta)

                                        'Get the X/Y point in the SOURCE Alignment
                                        sourceProfileAlignment.PointLocationWithCheck(curveSta, 0, x, y)

                                        'Get STA and OFFSET of the X/Y point in the SUPERIMPOSED Alignment
                                        If superImposedProfileAlignment.StationOffsetWithCheck(x, y, station, offset) Then
                                            'Create a label for the SUPERIMPOSED Profile
                                            Dim objId As ObjectId = StationElevationLabel.Create(p.ObjectId, cmdSettings.label34VCStyleObjId, cmdSettings.label34VCMarkerStyleObjId, station, curveElev)

                                            'Create a link
                                            CreateDynamicLink(sourceProfileObjId, superImposedProfile.ObjectId, objId, SuperImposedLabelLinkedItem.SuperImposedLabelType.VC34, linkOrderNumber)
                                        End If
                                    End If
                                    If cmdSettings.shouldLabelEVC Then
                                        curveSta = pvi.VerticalCurve.EndStation
                                        ' The end elevation is read with ElevationAt at
                                        ' EndStation. UpdateLabel uses VerticalCurve.EndElevation
                                        ' for the same point.
                                        curveElev = sourceProfile.ElevationAt(curveSta)

                                        'Get the X/Y point in the SOURCE Alignment
                                        sourceProfileAlignment.PointLocationWithCheck(curveSta, 0, x, y)

                                        'Get STA and OFFSET of the X/Y point in the SUPERIMPOSED Alignment
                                        If superImposedProfileAlignment.StationOffsetWithCheck(x, y, station, offset) Then
                                            'Create a label for the SUPERIMPOSED Profile
                                            Dim objId As ObjectId = StationElevationLabel.Create(p.ObjectId, cmdSettings.labelEVCStyleObjId, cmdSettings.labelEVCMarkerStyleObjId, station, curveElev)

                                            'Create a link
                                            CreateDynamicLink(sourceProfileObjId, superImposedProfile.ObjectId, objId, SuperImposedLabelLinkedItem.SuperImposedLabelType.EVC, linkOrderNumber)
                                        End If
                                    End If
                                ' A PVI without a vertical curve has no span to divide, so a
                                ' single grade-break label is placed at the PVI's own station.
                                Case ProfileEntityType.Tangent, ProfileEntityType.None
                                    'This is harder... we don't have the vertical curve length. We can't match the 1/4, 1/2, ... of the curve.
                                    'So just label Grade Breaks like they are Vertical Points of Intersection (because for them they actually are)
                                    If cmdSettings.shouldLabelGB Then
                                        ' A grade break at station 250 is located by PointLocation
                                        ' at (250, offset 0) on the source alignment, then
                                        ' re-stationed on the superimposed alignment.
                                        Dim curveSta As Double = pvi.Station
                                        Dim curveElev As Double = sourceProfile.ElevationAt(curveSta)

                                        'Get the X/Y point in the SOURCE Alignment
                                        sourceProfileAlignment.PointLocation(curveSta, 0, x, y)

                                        'Get STA and OFFSET of the X/Y point in the SUPERIMPOSED Alignment
                                        If superImposedProfileAlignment.StationOffsetWithCheck(x, y, station, offset) Then
                                            'Create a label for the SUPERIMPOSED Profile
                                            Dim objId As ObjectId = StationElevationLabel.Create(p.ObjectId, cmdSettings.labelGBStyleObjId, cmdSettings.labelGBMarkerStyleObjId, station, curveElev)

                                            'Create a link
                                            CreateDynamicLink(sourceProfileObjId, superImposedProfile.ObjectId, objId, SuperImposedLabelLinkedItem.SuperImposedLabelType.GradeBreak, linkOrderNumber)
                                        End If
                                    End If
                            End Select

                            ' The counter advances for every PVI, including ones that got no label
                            ' or were skipped by the settings. That keeps each link's Number equal
                            ' to the PVI index.
                            linkOrderNumber += 1
                        Next
                    Next
                    'Finalize link manager
                    Initialization.m_linkManager.SaveToDatabase()
                    ' The link manager is saved before Commit, so the links and the labels they
                    ' reference are written by the same transaction.
                    tr.Commit()
                End If
            End Using
            ret = "Success"
            Return ret
        Catch ex As Exception
            ' Any failure, including a null cast result, ends here with the transaction
            ' uncommitted.
            Return ex.Message
        End Try
    End Function


    ''' <summary>
    ''' Advanced Link Creation, adding the Label type and Index
    ''' </summary>
    Public Sub CreateDynamicLink(profileSourceObjId As ObjectId, profileSuperImposedObjId As ObjectId, labelObjId As ObjectId, lblType As SuperImposedLabelLinkedItem.SuperImposedLabelType, number As Integer)
        ' Parent is the source profile and child is the superimposed profile. Number is the PVI
        ' index, and LabelType chooses the curve fraction that UpdateLabel recomputes. The link is
        ' only handed to the link manager here; RunCommand persists it with SaveToDatabase.
        Dim newLinkedItem As New SuperImposedLabelLinkedItem
        newLinkedItem.Type = LinkedItem.LinkType.SuperimposedLabel
        newLinkedItem.ParentObjId = profileSourceObjId
        newLinkedItem.ChildObjId = profileSuperImposedObjId
        newLinkedItem.LabelObjectId = labelObjId
        newLinkedItem.Number = number
        newLinkedItem.LabelType = lblType
        Initialization.m_linkManager.CreateLink(newLinkedItem)
    End Sub

    ''' <summary>
    ''' Link the UI to the Command Settings
    ''' </summary>
    Public Sub FillCmdSettings(ByRef passedValues As List(Of TypedValue))
        ' The expected layout is: index 0 is the profile ObjectId; 1–6 are flags for BVC, 1/4,
        ' mid, 3/4, EVC and grade break; 7–18 are label-style and marker-style name pairs in that
        ' same order. A shorter list throws.
        cmdSettings.profileObjId = CType(passedValues(0).Value, ObjectId)

        ' A flag is true only when its text, trimmed and lowercased, is "true". For example, "
        ' True " is true, while "1" or "yes" is false.
        cmdSettings.shouldLabelBVC = (passedValues(1).Value.ToString.Trim.ToLower = "true")
        cmdSettings.shouldLabel14VC = (passedValues(2).Value.ToString.Trim.ToLower = "true")
        cmdSettings.shouldLabelMVC = (passedValues(3).Value.ToString.Trim.ToLower = "true")
        cmdSettings.shouldLabel34VC = (passedValues(4).Value.ToString.Trim.ToLower = "true")
        cmdSettings.shouldLabelEVC = (passedValues(5).Value.ToString.Trim.ToLower = "true")
        cmdSettings.shouldLabelGB = (passedValues(6).Value.ToString.Trim.ToLower = "true")
        cmdSettings.labelBVCStyleName = passedValues(7).Value.ToString
        cmdSettings.labelBVCMarkerStyleName = passedValues(8).Value.ToString
        cmdSettings.label14VCStyleName = passedValues(9).Value.ToString
        cmdSettings.label14VCMarkerStyleName = passedValues(10).Value.ToString
        cmdSettings.labelMVCStyleName = passedValues(11).Value.ToString
        cmdSettings.labelMVCMarkerStyleName = passedValues(12).Value.ToString
        cmdSettings.label34VCStyleName = passedValues(13).Value.ToString
        cmdSettings.label34VCMarkerStyleName = passedValues(14).Value.ToString
        cmdSettings.labelEVCStyleName = passedValues(15).Value.ToString
        cmdSettings.labelEVCMarkerStyleName = passedValues(16).Value.ToString
        cmdSettings.labelGBStyleName = passedValues(17).Value.ToString
        cmdSettings.labelGBMarkerStyleName = passedValues(18).Value.ToString

        ' The style names are resolved against the active Civil document, so the styles must exist
        ' in the drawing the command runs on.
        Dim doc As CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

        'Link Styles
        cmdSettings.labelBVCStyleObjId = CivilDocumentExtensions.GetProfileViewStaElevLabelStyleObjIdByName(doc, cmdSettings.labelBVCStyleName)
        cmdSettings.label14VCStyleObjId = CivilDocumentExtensions.GetProfileViewStaElevLabelStyleObjIdByName(doc, cmdSettings.label14VCStyleName)
        cmdSettings.labelMVCStyleObjId = CivilDocumentExtensions.GetProfileViewStaElevLabelStyleObjIdByName(doc, cmdSettings.labelMVCStyleName)
        cmdSettings.label34VCStyleObjId = CivilDocumentExtensions.GetProfileViewStaElevLabelStyleObjIdByName(doc, cmdSettings.label34VCStyleName)
        cmdSettings.labelEVCStyleObjId = CivilDocumentExtensions.GetProfileViewStaElevLabelStyleObjIdByName(doc, cmdSettings.labelEVCStyleName)
        cmdSettings.labelGBStyleObjId = CivilDocumentExtensions.GetProfileViewStaElevLabelStyleObjIdByName(doc, cmdSettings.labelGBStyleName)

        ' Marker styles are resolved by name in the same way; each is paired with the label style
        ' of the same point type.
        cmdSettings.labelBVCMarkerStyleObjId = CivilDocumentExtensions.GetMarkerStyleObjIdByName(doc, cmdSettings.labelBVCMarkerStyleName)
        cmdSettings.label14VCMarkerStyleObjId = CivilDocumentExtensions.GetMarkerStyleObjIdByName(doc, cmdSettings.label14VCMarkerStyleName)
        cmdSettings.labelMVCMarkerStyleObjId = CivilDocumentExtensions.GetMarkerStyleObjIdByName(doc, cmdSettings.labelMVCMarkerStyleName)
        cmdSettings.label34VCMarkerStyleObjId = CivilDocumentExtensions.GetMarkerStyleObjIdByName(doc, cmdSettings.label34VCMarkerStyleName)
        cmdSettings.labelEVCMarkerStyleObjId = CivilDocumentExtensions.GetMarkerStyleObjIdByName(doc, cmdSettings.labelEVCMarkerStyleName)
        cmdSettings.labelGBMarkerStyleObjId = CivilDocumentExtensions.GetMarkerStyleObjIdByName(doc, cmdSettings.labelGBMarkerStyleName)
    End Sub

    ''' <summary>
    ''' Re-positions one label from its stored link. Any exception, such as a deleted object or an
    ''' index no longer in range, is swallowed and leaves the label where it was.
    ''' </summary>
    Public Shared Sub UpdateLabel(ByRef superImposedLabelLink As SuperImposedLabelLinkedItem)
        Try
            Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim lnk As SuperImposedLabelLinkedItem = superImposedLabelLink
                Dim sourceProfile As Profile = TryCast(lnk.ParentObjId.GetObject(OpenMode.ForRead), Profile)
                Dim sourceProfileAlignment As Alignment = TryCast(sourceProfile.AlignmentId.GetObject(OpenMode.ForRead), Alignment)
                Dim superImposedProfile As Profile = TryCast(lnk.ChildObjId.GetObject(OpenMode.ForRead), Profile)
                ' The label is opened ForWrite because UpdateLabelLocation moves it with
                ' TransformBy.
                Dim superImposedLabel As StationElevationLabel = TryCast(lnk.LabelObjectId.GetObject(OpenMode.ForWrite), StationElevationLabel)
                ' Here the superimposed alignment comes from the superimposed profile's
                ' AlignmentId, while RunCommand used each profile view's AlignmentId.
                Dim superImposedProfileAlignment As Alignment = TryCast(superImposedProfile.AlignmentId.GetObject(OpenMode.ForRead), Alignment)

                ' Number is the PVI index stored by RunCommand. If PVIs are inserted or removed
                ' before it in the source profile, it points to a different PVI or falls out of
                ' range.
                Dim pvi As ProfilePVI = sourceProfile.PVIs(lnk.Number)
                ' The same fractions as RunCommand are recomputed from the current source profile,
                ' so the label follows later edits to that PVI's curve.
                Select Case lnk.LabelType
                    Case SuperImposedLabelLinkedItem.SuperImposedLabelType.BVC
                        UpdateLabelLocation(sourceProfileAlignment, superImposedProfileAlignment, superImposedLabel, pvi.VerticalCurve.StartStation, pvi.VerticalCurve.StartElevation)
                    Case SuperImposedLabelLinkedItem.SuperImposedLabelType.VC14
                        ' For example, a curve that now runs from 200 to 300 gives 200 + 100 ×
                        ' 0.25 = 225.
                        Dim curveStation As Double = pvi.VerticalCurve.StartStation + ((pvi.VerticalCurve.EndStation - pvi.VerticalCurve.StartStation) * 0.25)
                        Dim curveElevation As Double = sourceProfile.ElevationAt(curveStation)
                        UpdateLabelLocation(sourceProfileAlignment, superImposedProfileAlignment, superImposedLabel, curveStation, curveElevation)
                    Case SuperImposedLabelLinkedItem.SuperImposedLabelType.MVC
                        Dim curveStation As Double = pvi.VerticalCurve.StartStation + ((pvi.VerticalCurve.EndStation - pvi.VerticalCurve.StartStation) * 0.5)
                        Dim curveElevation As Double = sourceProfile.ElevationAt(curveStation)
                        UpdateLabelLocation(sourceProfileAlignment, superImposedProfileAlignment, superImposedLabel, curveStation, curveElevation)
                    Case SuperImposedLabelLinkedItem.SuperImposedLabelType.VC34
                        Dim curveStation As Double = pvi.VerticalCurve.StartStation + ((pvi.VerticalCurve.EndStation - pvi.VerticalCurve.StartStation) * 0.75)
                        Dim curveElevation As Double = sourceProfile.ElevationAt(curveStation)
                        UpdateLabelLocation(sourceProfileAlignment, superImposedProfileAlignment, superImposedLabel, curveStation, curveElevation)
                    Case SuperImposedLabelLinkedItem.SuperImposedLabelType.EVC
                        ' The end point uses the curve's stored EndElevation rather than
                        ' ElevationAt.
                        UpdateLabelLocation(sourceProfileAlignment, superImposedProfileAlignment, superImposedLabel, pvi.VerticalCurve.EndStation, pvi.VerticalCurve.EndElevation)
                    Case SuperImposedLabelLinkedItem.SuperImposedLabelType.GradeBreak
                        ' A grade break uses the PVI's own station and elevation.
                        UpdateLabelLocation(sourceProfileAlignment, superImposedProfileAlignment, superImposedLabel, pvi.Station, pvi.Elevation)
                End Select
                ' Without Commit, the move made by UpdateLabelLocation would be discarded when the
                ' transaction is disposed.
                tr.Commit()
            End Using
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Maps a source station to plan XY at offset 0, then to a station on the superimposed
    ''' alignment. That station and the given elevation become a point in the label's profile view,
    ''' and the label is translated onto it. If the XY does not project onto the superimposed
    ''' alignment, the label is left unchanged.
    ''' </summary>
    Public Shared Sub UpdateLabelLocation(ByRef alignSource As Alignment, ByRef alignSuperimposed As Alignment, ByRef staElevLabel As StationElevationLabel, stationDest As Double, elevationDest As Double)
        Dim xLabel As Double
        Dim yLabel As Double
        Dim station As Double
        Dim offset As Double

        ' FeatureId is the profile view the label belongs to; GetPointAtStationElevation turns
        ' station and elevation into drawing coordinates for that view.
        Dim superImposedStaElevLabelView As ProfileView = TryCast(staElevLabel.FeatureId.GetObject(OpenMode.ForRead), ProfileView)
        alignSource.PointLocation(stationDest, 0, xLabel, yLabel)
        If alignSuperimposed.StationOffsetWithCheck(xLabel, yLabel, station, offset) Then
            Dim target As Point3d = superImposedStaElevLabelView.GetPointAtStationElevation(station, elevationDest)
            ' The label is moved by a displacement rather than by setting a position. For example,
            ' a label at (10, 5, 0) with a target of (12, 8, 0) moves by (2, 3, 0).
            Dim vect As Autodesk.AutoCAD.Geometry.Vector3d = staElevLabel.LabelLocation.GetVectorTo(target)
            staElevLabel.TransformBy(Matrix3d.Displacement(vect))
        End If
    End Sub

End Class
