' Places station-elevation labels on every profile view of a chosen profile, at the vertical-curve
' points and grade breaks of that profile's data-source profile. A LISP call enters through
' NET_SuperimposedLabels, which runs FillCmdSettings to turn its arguments into cmdSettings,
' including looked-up style ids, and then runs RunCommand. RunCommand creates the labels in one
' transaction. CreateDynamicLink records each label with the link manager, keyed by its PVI index
' and point type. Later, the shared UpdateLabel and UpdateLabelLocation recompute a linked label's
' point from the current profile and move the label there.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil

Public Class SuperimposedLabelsCommand

    ''' <summary>
    ''' Written by FillCmdSettings and read by RunCommand, so FillCmdSettings must run first on the
    ''' same instance.
    ''' </summary>
    Public cmdSettings As New SuperimposedLabelsSettings

    ''' <summary>
    ''' Returns "Success" or the message of any exception caught, so the LISP caller always gets
    ''' text back.
    ''' </summary>
    Public Function RunCommand() As String
        Try

            Dim retString As String = "Success"
            Dim db = AcadApp.DocumentManager.MdiActiveDocument.Database

            'Add each item to the database
            Using tr = db.TransactionManager.StartTransaction

                ' If the id is not a Profile, TryCast yields Nothing and the next line throws; the
                ' Catch turns that into the returned message.
                Dim baseProfile = TryCast(cmdSettings.profileObjId.GetObject(OpenMode.ForWrite), Profile)
                ' The data-source profile supplies the PVIs that get labelled, while the labels go
                ' into the views that show the base profile.
                Dim superImposedProfileObjId = baseProfile.DataSourceId

                If superImposedProfileObjId = ObjectId.Null Then
                    'Could not find the superimposed profile. This is probably becase it was deleted. We will just clean this up automatically in case the user
                    'Deletes the whole profile in error
                    Return retString
                End If

                'Open Profile that has the superimposed labels.
                Dim superImposedProfile = TryCast(superImposedProfileObjId.GetObject(OpenMode.ForRead), Profile)

                ' Labels are made separately for each view, so a profile shown in two views gets
                ' two sets of labels and links.
                For Each pView In ProfileExtensions.GetProfileViewsShowingMe(baseProfile)

                    'Station Offset information 
                    Dim pvAlignment = TryCast(pView.AlignmentId.GetObject(OpenMode.ForRead), Alignment)
                    Dim superimposedAlignment = TryCast(superImposedProfile.AlignmentId.GetObject(OpenMode.ForRead), Alignment)
                    ' These outputs are reused by each PointLocation and StationOffset call below
                    ' and are overwritten on each call.
                    Dim stationPointX, stationPointY As Double
                    Dim sta, off As Double

                    'Loop through each PVI and add labels
                    Dim i = 0

                    ' i counts every PVI, including ones that get no label, so it always equals
                    ' the PVI's position in PVIs; UpdateLabel later reads the same PVI back by
                    ' that number. It restarts at zero for each view.
                    For Each pvi In superImposedProfile.PVIs

                        'Get profile PVI type.
                        Select Case pvi.PVIType

                            'Vertical curves
                            Case ProfileEntityType.Circular, ProfileEntityType.ParabolaSymmetric, ProfileEntityType.ParabolaAsymmetric

                                'Labels BVC
                                If cmdSettings.shouldLabelBVC Then
                                    ' Converts the curve start station, at zero offset, to a plan
                                    ' point on the data-source alignment, so the label lands where
                                    ' that plan point projects onto the view's own alignment, even
                                    ' when the two alignments station differently.
                                    superimposedAlignment.PointLocationWithCheck(pvi.VerticalCurve.StartStation, 0, stationPointX, stationPointY)
                                    ' A label is made only if the point projects onto the view's
                                    ' alignment; otherwise this point type is skipped for this
                                    ' PVI.
                                    If pvAlignment.StationOffsetWithCheck(stationPointX, stationPointY, sta, off) Then
                                        Dim superImposedBVCLabelObjId = StationElevationLabel.Create(pView.ObjectId,
                                                                                                  cmdSettings.labelBVCStyleObjId,
                                                                                                  cmdSettings.labelBVCMarkerStyleObjId,
                                                                              sta, pvi.VerticalCurve.StartElevation)
                                        ' The data-source profile goes in as the link's parent and
                                        ' the base profile as its child, along with the PVI index
                                        ' and point type.
                                        CreateDynamicLink(superImposedProfileObjId, baseProfile.ObjectId, superImposedBVCLabelObjId,
                                                                SuperImposedLabelLinkedItem.SuperImposedLabelType.BVC, i)
                                    End If
                                End If

                                'Labels 1/4 VC
                                If cmdSettings.shouldLabel14VC Then
                                    Dim eleLoc As Double
                                    ' For a curve from station 100 to 300 this gives 100 + 200 ×
                                    ' 0.25 = 150.
                                    Dim sta14VC = pvi.VerticalCurve.StartStation + (pvi.VerticalCurve.EndStation - pvi.VerticalCurve.StartStation) * 0.25
                                    ' The elevation is read on the data-source profile at its own
                                    ' station, not at the station found on the view's alignment.
                                    eleLoc = superImposedProfile.ElevationAt(sta14VC)
                                    superimposedAlignment.PointLocationWithCheck(sta14VC, 0, stationPointX, stationPointY)
                                    If pvAlignment.StationOffsetWithCheck(stationPointX, stationPointY, sta, off) Then
                                        Dim super14VcLabelObjId = StationElevationLabel.Create(
                                                pView.ObjectId, cmdSettings.label14VCStyleObjId,
                                                cmdSettings.label14VCMarkerStyleObjId, sta, eleLoc)
                                        CreateDynamicLink(superImposedProfileObjId, baseProfile.ObjectId, super14VcLabelObjId,
                                                              SuperImposedLabelLinkedItem.SuperImposedLabelType.VC14, i)
                                    End If
                                End If

                                'Labels MVC 
                                If cmdSettings.shouldLabelMVC Then
                                    Dim eleLoc As Double
                                    ' For a curve from 100 to 300 this gives 200.
                                    Dim staMVC = pvi.VerticalCurve.StartStation + (pvi.VerticalCurve.EndStation - pvi.
                                                VerticalCurve.StartStation) * 0.5
                                    eleLoc = superImposedProfile.ElevationAt(staMVC)
                                    superimposedAlignment.PointLocationWithCheck(staMVC, 0, stationPointX, stationPointY)
                                    If pvAlignment.StationOffsetWithCheck(stationPointX, stationPointY, sta, off) Then
                                        Dim superMVCLabelObjId = StationElevationLabel.Create(
                                                 pView.ObjectId,
                                                 cmdSettings.labelMVCStyleObjId,
                                                  cmdSettings.labelMVCMarkerStyleObjId, sta, eleLoc)
                                        CreateDynamicLink(superImposedProfileObjId, baseProfile.ObjectId, superMVCLabelObjId,
                                                             SuperImposedLabelLinkedItem.SuperImposedLabelType.MVC, i)
                                    End If
                                End If

                                'Labels 3/4 VC
                                If cmdSettings.shouldLabel34VC Then
                                    Dim eleLoc As Double
                                    ' For a curve from 100 to 300 this gives 250.
                                    Dim sta34VC = pvi.VerticalCurve.StartStation + (pvi.VerticalCurve.EndStation - pvi.
                                                VerticalCurve.StartStation) * 0.75
                                    eleLoc = superImposedProfile.ElevationAt(sta34VC)
                                    superimposedAlignment.PointLocationWithCheck(sta34VC, 0, stationPointX, stationPointY)
                                    If pvAlignment.StationOffsetWithCheck(stationPointX, stationPointY, sta, off) Then
                                        Dim super34VcLabelObjId = StationElevationLabel.Create(
                                                 pView.ObjectId,
                                                 cmdSettings.label34VCStyleObjId,
                                                 cmdSettings.label34VCMarkerStyleObjId, sta, eleLoc)
                                        CreateDynamicLink(
                                                   superImposedProfileObjId, baseProfile.ObjectId, super34VcLabelObjId,
                                                                   SuperImposedLabelLinkedItem.SuperImposedLabelType.VC34, i)
                                    End If
                                End If

                                'Labels EVC
                                If cmdSettings.shouldLabelEVC Then
                                    Dim eleLoc As Double
                                    ' Unlike BVC, which takes StartElevation directly, the EVC
                                    ' elevation is read through ElevationAt at the end station.
                                    Dim staEVC = pvi.VerticalCurve.EndStation
                                    eleLoc = superImposedProfile.ElevationAt(staEVC)
                                    superimposedAlignment.PointLocationWithCheck(staEVC, 0, stationPointX, stationPointY)
                                    If pvAlignment.StationOffsetWithCheck(stationPointX, stationPointY, sta, off) Then
                                        Dim superEVCLabelObjId = StationElevationLabel.Create(
                                                pView.ObjectId, cmdSettings.labelEVCStyleObjId,
                                                cmdSettings.labelEVCMarkerStyleObjId, sta, eleLoc)
                                        CreateDynamicLink(superImposedProfileObjId, baseProfile.ObjectId, superEVCLabelObjId,
                                                             SuperImposedLabelLinkedItem.SuperImposedLabelType.EVC, i)
                                    End If
                                End If

                            ' The label goes at the PVI station itself instead of at a point along
                            ' a curve.
                            Case ProfileEntityType.Tangent, CType(262, ProfileEntityType) 'Grade Break

                                'Label Grade Break
                                If cmdSettings.shouldLabelGB Then
                                    Dim staGB = pvi.Station
                                    Dim eleLoc As Double
                                    eleLoc = superImposedProfile.ElevationAt(staGB)
                                    superimposedAlignment.PointLocation(staGB, 0, stationPointX, stationPointY)
                                    If pvAlignment.StationOffsetWithCheck(stationPointX, stationPointY, sta, off) Then
                                        Dim superGBLabelObjId =
                                             StationElevationLabel.Create(pView.ObjectId, cmdSettings.
                                                                          labelGBStyleObjId, cmdSettings.labelGBMarkerStyleObjId, sta,
                                                                          eleLoc)
                                        CreateDynamicLink(superImposedProfileObjId, baseProfile.ObjectId, superGBLabelObjId,
                                                                  SuperImposedLabelLinkedItem.SuperImposedLabelType.GradeBreak, i)
                                    End If
                                End If

                        End Select

                        ' The increment sits outside the Select, so PVIs of any other type still
                        ' advance the index.
                        i += 1
                    Next

                Next

                ' Called while the transaction is still open, before Commit.
                Initialization.m_linkManager.SaveToDatabase() 'so the user can delete the links later
                ' Without Commit, disposing the transaction discards every label made in it. The
                ' early return for a missing data source leaves by this same route, with nothing
                ' written.
                tr.Commit()
            End Using


            Return "Success"
        Catch ex As Exception
            ' Labels made before the failure are not kept, because the transaction was never
            ' committed.
            Return (ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' LISP start: the arguments are the values FillCmdSettings reads; returns RunCommand's text.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("NET_SuperimposedLabels")>
    Public Function NET_SuperimposedLabels(args As ResultBuffer) As ResultBuffer
        ' The argument order must match the fixed positions FillCmdSettings reads.
        FillCmdSettings(args.AsArray.ToList)
        ' The status text goes back to LISP as a single text value.
        Return New ResultBuffer(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, RunCommand()))
    End Function

    ''' <summary>
    ''' Builds one link per label and passes it to the link manager. ParentObjId holds the profile
    ''' whose PVIs were labelled, ChildObjId holds the profile shown in the view, and Number holds
    ''' the PVI index.
    ''' </summary>
    Sub CreateDynamicLink(profileSourceObjId As ObjectId, profileSuperImposedObjId As ObjectId, labelObjId As ObjectId, lblType As SuperImposedLabelLinkedItem.SuperImposedLabelType, number As Integer)

        'Create item
        Dim lnk As New SuperImposedLabelLinkedItem
        lnk.Type = LinkedItem.LinkType.SuperimposedLabel
        lnk.ParentObjId = profileSourceObjId
        lnk.ChildObjId = profileSuperImposedObjId
        lnk.LabelObjectId = labelObjId
        lnk.Number = number
        lnk.LabelType = lblType
        Initialization.m_linkManager.CreateLink(lnk)

    End Sub

    ''' <summary>
    ''' Expects 19 values: the profile ObjectId at 0, six flags at 1–6 and twelve style names at
    ''' 7–18. Fewer values throw here, outside RunCommand's Try, so the error reaches the LISP
    ''' caller instead of coming back as text.
    ''' </summary>
    Sub FillCmdSettings(ByRef passedValues As List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue))

        ' The first value must hold an ObjectId, or the CType conversion throws.
        cmdSettings.profileObjId = CType(passedValues(0).Value, ObjectId)

        'now load rest of settings
        cmdSettings.shouldLabelBVC = passedValues(1).Value.ToString.Trim.ToLower = "true"
        ' A flag is set only when the value's text, trimmed and lowercased, is exactly "true", so
        ' " True " counts and "T" or "1" does not.
        cmdSettings.shouldLabel14VC = passedValues(2).Value.ToString.Trim.ToLower = "true"
        cmdSettings.shouldLabelMVC = passedValues(3).Value.ToString.Trim.ToLower = "true"
        cmdSettings.shouldLabel34VC = passedValues(4).Value.ToString.Trim.ToLower = "true"
        cmdSettings.shouldLabelEVC = passedValues(5).Value.ToString.Trim.ToLower = "true"
        cmdSettings.shouldLabelGB = passedValues(6).Value.ToString.Trim.ToLower = "true"
        ' Positions 7 through 18 alternate between label style name and marker style name for BVC,
        ' 1/4 VC, MVC, 3/4 VC, EVC and grade break, in that order.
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

        'Get styles from name (We have to do it here in the active document since it is the only one that matters)
        Dim civDoc = CivilApplication.ActiveDocument
        ' Names become ids here, against the active Civil document, so RunCommand only receives
        ' ids.
        cmdSettings.labelBVCStyleObjId = civDoc.GetProfileViewStaElevLabelStyleObjIdByName(cmdSettings.labelBVCStyleName)
        cmdSettings.label14VCStyleObjId = civDoc.GetProfileViewStaElevLabelStyleObjIdByName(cmdSettings.label14VCStyleName)
        cmdSettings.labelMVCStyleObjId = civDoc.GetProfileViewStaElevLabelStyleObjIdByName(cmdSettings.labelMVCStyleName)
        cmdSettings.label34VCStyleObjId = civDoc.GetProfileViewStaElevLabelStyleObjIdByName(cmdSettings.label34VCStyleName)
        cmdSettings.labelEVCStyleObjId = civDoc.GetProfileViewStaElevLabelStyleObjIdByName(cmdSettings.labelEVCStyleName)
        cmdSettings.labelGBStyleObjId = civDoc.GetProfileViewStaElevLabelStyleObjIdByName(cmdSettings.labelGBStyleName)
        'Get marker style from name
        cmdSettings.labelBVCMarkerStyleObjId = civDoc.GetMarkerStyleObjIdByName(cmdSettings.labelBVCMarkerStyleName)
        cmdSettings.label14VCMarkerStyleObjId = civDoc.GetMarkerStyleObjIdByName(cmdSettings.label14VCMarkerStyleName)
        cmdSettings.labelMVCMarkerStyleObjId = civDoc.GetMarkerStyleObjIdByName(cmdSettings.labelMVCMarkerStyleName)
        cmdSettings.label34VCMarkerStyleObjId = civDoc.GetMarkerStyleObjIdByName(cmdSettings.label34VCMarkerStyleName)
        cmdSettings.labelEVCMarkerStyleObjId = civDoc.GetMarkerStyleObjIdByName(cmdSettings.labelEVCMarkerStyleName)
        cmdSettings.labelGBMarkerStyleObjId = civDoc.GetMarkerStyleObjIdByName(cmdSettings.labelGBMarkerStyleName)

    End Sub

    'Update Label Locations
    Shared Sub UpdateLabel(ByRef superImposedLabelLink As SuperImposedLabelLinkedItem)

        ' Recomputes where one linked label belongs from the current parent profile and moves it
        ' there. Any exception ends the update silently, leaving the label where it was.
        Try
            Dim db = AcadApp.DocumentManager.MdiActiveDocument.Database

            Using tr = db.TransactionManager.StartTransaction

                'Open Objects
                Dim profileSource = TryCast(superImposedLabelLink.ParentObjId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Profile)
                ' The parent profile's alignment converts the stored station into a plan point.
                Dim alignSource = TryCast(profileSource.AlignmentId.GetObject(OpenMode.ForRead), Alignment)
                Dim profileSuperimposed = TryCast(superImposedLabelLink.ChildObjId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Profile)
                ' The label is opened for write because UpdateLabelLocation moves it.
                Dim labelSuperimposed = TryCast(superImposedLabelLink.LabelObjectId.GetObject(OpenMode.ForWrite), StationElevationLabel)
                Dim alignSuperimposed = TryCast(profileSuperimposed.AlignmentId.GetObject(OpenMode.ForRead), Alignment)
                ' Number is the PVI index counted in RunCommand. If PVIs ahead of it were added or
                ' removed, it refers to whatever PVI now sits at that position, and an index past
                ' the end throws into the silent Catch.
                Dim pvi As Autodesk.Civil.DatabaseServices.ProfilePVI = profileSource.PVIs(superImposedLabelLink.Number)

                Select Case superImposedLabelLink.LabelType
                    Case SuperImposedLabelLinkedItem.SuperImposedLabelType.BVC
                        ' BVC uses the curve's start elevation directly, as RunCommand did when it
                        ' created the label.
                        UpdateLabelLocation(alignSource, alignSuperimposed, labelSuperimposed, pvi.VerticalCurve.StartStation, pvi.VerticalCurve.StartElevation)

                    Case SuperImposedLabelLinkedItem.SuperImposedLabelType.VC14
                        ' Fractional stations are recomputed from the current curve, so the label
                        ' follows changes to curve length or position.
                        Dim sta14VC = pvi.VerticalCurve.StartStation + (pvi.VerticalCurve.EndStation - pvi.VerticalCurve.StartStation) * 0.25
                        Dim eleLoc14VC As Double = profileSource.ElevationAt(sta14VC)
                        UpdateLabelLocation(alignSource, alignSuperimposed, labelSuperimposed, sta14VC, eleLoc14VC)

                    Case SuperImposedLabelLinkedItem.SuperImposedLabelType.MVC
                        Dim staMVC = pvi.VerticalCurve.StartStation + (pvi.VerticalCurve.EndStation - pvi.VerticalCurve.StartStation) * 0.5
                        Dim eleLocMVC As Double = profileSource.ElevationAt(staMVC)
                        UpdateLabelLocation(alignSource, alignSuperimposed, labelSuperimposed, staMVC, eleLocMVC)

                    Case SuperImposedLabelLinkedItem.SuperImposedLabelType.VC34
                        Dim sta34VC = pvi.VerticalCurve.StartStation + (pvi.VerticalCurve.EndStation - pvi.VerticalCurve.StartStation) * 0.75
                        Dim eleLoc34VC As Double = profileSource.ElevationAt(sta34VC)
                        UpdateLabelLocation(alignSource, alignSuperimposed, labelSuperimposed, sta34VC, eleLoc34VC)

                    Case SuperImposedLabelLinkedItem.SuperImposedLabelType.EVC
                        UpdateLabelLocation(alignSource, alignSuperimposed, labelSuperimposed, pvi.VerticalCurve.EndStation, pvi.VerticalCurve.EndElevation)

                    Case SuperImposedLabelLinkedItem.SuperImposedLabelType.GradeBreak
                        ' Grade breaks use the PVI's own station and elevation.
                        UpdateLabelLocation(alignSource, alignSuperimposed, labelSuperimposed, pvi.Station, pvi.Elevation)

                End Select
                ' The move is kept only if the update reaches this Commit.
                tr.Commit()
            End Using

        Catch ex As Exception
            'it deleted the parent
        End Try
    End Sub

    ''' <summary>
    ''' Turns a station on alignSource into a plan point, then projects that point onto
    ''' alignSuperimposed to get a station there. It asks the label's profile view for the drawing
    ''' point at that station and elevation and shifts the label by the difference. If the
    ''' projection fails, the label is left untouched.
    ''' </summary>
    Shared Sub UpdateLabelLocation(ByRef alignSource As Alignment, ByRef alignSuperimposed As Alignment, ByRef staElevLabel As StationElevationLabel, stationDest As Double, elevationDest As Double)
        Dim stationPointX, stationPointY As Double
        Dim sta, off As Double
        ' FeatureId gives the profile view the label belongs to, which sets the vertical scale and
        ' datum used for the target point.
        Dim pv = TryCast(staElevLabel.FeatureId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ProfileView)
        alignSource.PointLocationWithCheck(stationDest, 0, stationPointX, stationPointY)
        If alignSuperimposed.StationOffsetWithCheck(stationPointX, stationPointY, sta, off) Then
            Dim locationTarget = pv.GetPointAtStationElevation(sta, elevationDest)
            ' For a label at (10,5) and a target at (12,8), delta is (2,3), and the displacement
            ' below moves the label by that amount.
            Dim delta = staElevLabel.LabelLocation.GetVectorTo(locationTarget)
            staElevLabel.TransformBy(Matrix3d.Displacement(delta))
        End If
    End Sub

End Class
