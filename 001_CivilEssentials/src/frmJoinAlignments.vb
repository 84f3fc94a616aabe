' Provides a dialog that joins one alignment in the active Civil document onto the end of another,
' either into the first alignment itself or into a new siteless alignment. Load fills both list
' boxes with the names of every site alignment and then every siteless alignment. The OK handler
' validates the choices, stores them in the public fields and calls JoinAlignments. JoinAlignments
' finds the two alignments by name, bridges any gap with a fixed line, appends the second's
' geometry through CopyEntities and replays its finished-profile PVIs through CopyProfile1,
' shifted by a station offset. The form hides instead of closing, so its public fields can still
' be read afterwards.
Imports Autodesk.AECC.Interop.Land

Public Class frmJoinAlignments

    ''' <summary>
    ''' Holds "CANCEL" from Load and from the Cancel button, and becomes "OK" only once every check
    ''' in the OK handler passes, just before the join runs.
    ''' </summary>
    Public ReturnMethod As String
    ''' <summary>
    ''' Both names are copied from the list selections, and JoinAlignments finds the alignments
    ''' again by name alone.
    ''' </summary>
    Public FirstAlignmentName As String
    Public SecondAlignmentName As String
    ''' <summary>
    ''' "ADD" joins into the first alignment, and "NEW" builds a new alignment named by
    ''' NewAlignName, which is set to an empty string in ADD mode.
    ''' </summary>
    Public AddOrCreate As String
    Public NewAlignName As String

    ''' <summary>
    ''' The OK handler decides the mode from rbAdd alone, so any state other than rbAdd checked
    ''' counts as NEW.
    ''' </summary>
    Private Sub rbnew_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnew.CheckedChanged
        If rbnew.Checked = True Then
            txtNewAlignName.Enabled = True
        Else
            txtNewAlignName.Enabled = False
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ReturnMethod = "CANCEL"
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        ' The public fields are assigned before the same-name and empty-name checks, so a rejected
        ' attempt leaves them holding the rejected values while ReturnMethod keeps its earlier
        ' value.
        If lstFirst.SelectedIndex < 0 Then
            MsgBox("You must select a first alignment")
            Exit Sub
        End If

        If lstSecond.SelectedIndex < 0 Then
            MsgBox("You must selec a second alignment")
            Exit Sub
        End If

        FirstAlignmentName = lstFirst.Items(lstFirst.SelectedIndex).ToString
        SecondAlignmentName = lstSecond.Items(lstSecond.SelectedIndex).ToString

        If rbAdd.Checked = True Then
            AddOrCreate = "ADD"
            NewAlignName = ""
        Else
            AddOrCreate = "NEW"
            NewAlignName = txtNewAlignName.Text
        End If

        ' Names are compared, not objects, so two alignments with the same name in different sites
        ' are rejected here.
        If FirstAlignmentName = SecondAlignmentName Then
            MsgBox("First and Second alignment must be different alignments",, "Error")
            Exit Sub
        End If

        ' Only an exactly empty string is refused, and a name made of spaces passes.
        If AddOrCreate = "NEW" And NewAlignName = "" Then
            MsgBox("You must supply a name for the new alignment",, "Error")
            Exit Sub
        End If

        ReturnMethod = "OK"
        JoinAlignments(FirstAlignmentName, SecondAlignmentName, AddOrCreate, NewAlignName)

        Me.Hide()

    End Sub

    ''' <summary>
    ''' ReturnMethod is reset first, so leaving the dialog by any path other than a valid OK reads
    ''' as "CANCEL".
    ''' </summary>
    Private Sub frmJoinAlignments_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ReturnMethod = "CANCEL"

        Dim CivilDoc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument

        Dim aeccSite As AeccSite
        Dim aeccAlign As AeccAlignment

        ' Site alignments go in before siteless ones, and a name that occurs more than once
        ' appears that many times in each list.
        For Each aeccSite In CivilDoc.Sites
            For Each aeccAlign In aeccSite.Alignments
                lstFirst.Items.Add(aeccAlign.Name)
                lstSecond.Items.Add(aeccAlign.Name)
            Next
        Next

        For Each aeccAlign In CivilDoc.AlignmentsSiteless
            lstFirst.Items.Add(aeccAlign.Name)
            lstSecond.Items.Add(aeccAlign.Name)
        Next

    End Sub

    ''' <summary>
    ''' Align1 and Align2 stay Nothing if no alignment carries the given name, and every later step
    ''' dereferences them.
    ''' </summary>
    Private Sub JoinAlignments(ByVal Align1Name As String, ByVal Align2Name As String, ByVal AddorCreate As String, ByVal NewAlignName As String)

        Dim CivilDoc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument

        Dim Align1 As AeccAlignment
        Dim Align2 As AeccAlignment
        Dim Align3 As AeccAlignment

        Dim aeccSite As AeccSite
        Dim aeccAlign As AeccAlignment

        ' A later match overwrites an earlier one, so with duplicate names the last alignment
        ' found wins, and a siteless one beats any site one.
        For Each aeccSite In CivilDoc.Sites
            For Each aeccAlign In aeccSite.Alignments
                If aeccAlign.Name = Align1Name Then
                    Align1 = aeccAlign
                End If
                If aeccAlign.Name = Align2Name Then
                    Align2 = aeccAlign
                End If
            Next
        Next

        For Each aeccAlign In CivilDoc.AlignmentsSiteless
            If aeccAlign.Name = Align1Name Then
                Align1 = aeccAlign
            End If
            If aeccAlign.Name = Align2Name Then
                Align2 = aeccAlign
            End If
        Next

        ' NEW mode builds a siteless alignment with the first alignment's layer and style and the
        ' document's first label style set, then copies the first alignment's geometry and profile
        ' with a zero shift. MustExist is False there, so a finished profile is created on it if
        ' needed.
        If AddorCreate = "NEW" Then
            Dim Layer As String
            Dim AlignStyle As String
            Dim AlignLabelSet As String
            Layer = Align1.Layer.ToString
            AlignStyle = Align1.Style.Name
            AlignLabelSet = CivilDoc.AlignmentLabelStyleSets.Item(0).Name
            Align3 = CivilDoc.AlignmentsSiteless.Add(NewAlignName, Layer, AlignStyle, AlignLabelSet)
            Call CopyEntities(Align1, Align3)
            Call CopyProfile1(Align1, Align3, False, 0)
        Else
            ' ADD mode edits the first alignment in place, so its geometry and profile are
            ' extended directly.
            Align3 = Align1
        End If

        ' PointLocation at offset 0.0 fills only easting and northing, and the third slot stays
        ' 0.0.
        Dim Points1(2) As Double
        Dim Points2(2) As Double
        Call Align3.PointLocation(Align3.EndingStation, 0.0, Points1(0), Points1(1))
        Call Align2.PointLocation(Align2.StartingStation, 0.0, Points2(0), Points2(1))

        ' Each coordinate is tested on its own against 0.01. For example, an end at (100.000,
        ' 200.000) and a start at (100.005, 200.020) differ by 0.02 in northing, so a line joining
        ' them is attached after the last entity. Within tolerance, the second alignment's
        ' entities attach directly.
        If Math.Abs(Points1(0) - Points2(0)) > 0.01 Or Math.Abs(Points1(1) - Points2(1)) > 0.01 Then
            Align3.Entities.AddFixedLine3(Align3.Entities.LastEntity, Points1, Points2)
        End If

        Dim Align2Shift As Double

        ' The second alignment's geometry is appended after the first alignment and any bridging
        ' line; the returned value is the smallest destination starting station among the appended
        ' entities, and less the second alignment's starting station it becomes the station shift
        ' for the second alignment's profile.
        Align2Shift = CopyEntities(Align2, Align3) - Align2.StartingStation
        ' With MustExist True, the destination must already hold exactly one finished profile. In
        ' NEW mode that profile comes from the earlier copy of the first alignment's profile.
        ' Otherwise a message is shown and only the geometry ends up joined.
        Call CopyProfile1(Align2, Align3, True, Align2Shift)

    End Sub

    ''' <summary>
    ''' Walks the source chain from FirstEntity through EntityAfter, Count times, and adds a fixed
    ''' copy of each arc, spiral or tangent after the destination's current last entity, updating
    ''' LastEntity to each new id. Returns the smallest starting station among the added entities,
    ''' or -9999.0 when the source has no entities.
    ''' </summary>
    Private Function CopyEntities(ByVal SourceAlign As AeccAlignment, ByVal DestinationAlign As AeccAlignment) As Double

        Dim i As Integer
        Dim EntityCount As Integer
        Dim NextEntity As Integer
        Dim CurrentStation As Double
        Dim LastStation As Double
        Dim LastEntity As Integer
        ' -9999.0 marks "no station recorded yet" for the minimum test at the end of the loop.
        LastStation = -9999.0
        LastEntity = -1

        EntityCount = SourceAlign.Entities.Count
        i = 0
        NextEntity = SourceAlign.Entities.FirstEntity
        ' The tangent branch treats -1 as an empty destination and starts a free line with
        ' AddFixedLine1, while every other add is attached after this id.
        LastEntity = DestinationAlign.Entities.LastEntity
        Do Until i >= EntityCount

            ' Entity types outside these three cases add nothing but still advance the walk, and
            ' CurrentStation keeps its value from the previous pass.
            Select Case SourceAlign.Entities.EntityAtId(NextEntity).Type
                Case AeccAlignmentEntityType.aeccArc

                    Dim Arc1 As AeccAlignmentArc
                    Dim Arc2 As AeccAlignmentArc

                    Dim CenterPoint(2) As Double
                    Dim EndPoint(2) As Double

                    ' The array named CenterPoint is filled with the source arc's end easting and
                    ' northing, and together with LastEntity that is all AddFixedCurve8 receives.
                    Arc1 = SourceAlign.Entities.EntityAtId(NextEntity)

                    CenterPoint(0) = Arc1.EndEasting
                    CenterPoint(1) = Arc1.EndNorthing
                    CenterPoint(2) = 0.0

                    Arc2 = DestinationAlign.Entities.AddFixedCurve8(LastEntity, CenterPoint)

                    ' If reading the new arc's station or id throws, CurrentStation falls back to
                    ' the minimum so far and LastEntity is left unchanged, so the next entity
                    ' attaches to the previous one.
                    Try
                        CurrentStation = Arc2.StartingStation
                        LastEntity = Arc2.Id
                    Catch ex As Exception
                        CurrentStation = LastStation
                    End Try

                Case AeccAlignmentEntityType.aeccSpiral

                    Dim Spiral1 As AeccAlignmentSpiral
                    Dim Spiral2 As AeccAlignmentSpiral

                    Dim StartPoint(2) As Double
                    Dim PIPoint(2) As Double

                    Spiral1 = SourceAlign.Entities.EntityAtId(NextEntity)
                    ' Need to setup properties of spiral to add the spiral.  No default geometry exists for a spiral

                    StartPoint(0) = Spiral1.StartEasting
                    StartPoint(1) = Spiral1.StartNorthing
                    StartPoint(2) = 0.0

                    PIPoint(0) = Spiral1.SPIEasting
                    PIPoint(1) = Spiral1.SPINorthing
                    PIPoint(2) = 0.0

                    ' True for a right-hand spiral and False for any other direction, passed along
                    ' with the source radii, length and spiral type.
                    Dim [Type] As Boolean
                    If Spiral1.Direction = AeccAlignmentSpiralDirectionType.aeccSpiralRight Then
                        [Type] = True
                    Else
                        [Type] = False
                    End If

                    ' Unlike the arc and tangent cases, this block has no Try, so a failure in the
                    ' add or in reading the result leaves the function.
                    Spiral2 = DestinationAlign.Entities.AddFixedSpiral2(LastEntity, StartPoint, PIPoint, Spiral1.RadiusIn, Spiral1.RadiusOut, Spiral1.Length, [Type], Spiral1.SpiralType)

                    CurrentStation = Spiral2.StartingStation
                    LastEntity = Spiral2.Id

                Case AeccAlignmentEntityType.aeccTangent

                    Dim Tan1 As AeccAlignmentTangent
                    Dim Tan2 As AeccAlignmentTangent

                    Dim PointStart(2) As Double
                    Dim PointEnd(2) As Double
                    Tan1 = SourceAlign.Entities.EntityAtId(NextEntity)

                    PointStart(0) = Tan1.StartEasting
                    PointStart(1) = Tan1.StartNorthing
                    PointStart(2) = 0.0

                    PointEnd(0) = Tan1.EndEasting
                    PointEnd(1) = Tan1.EndNorthing
                    PointEnd(2) = 0.0

                    ' Only a first tangent on an empty destination is added free-standing, and
                    ' each later tangent is attached after LastEntity with the source's own start
                    ' and end points.
                    If LastEntity = -1 Then
                        Tan2 = DestinationAlign.Entities.AddFixedLine1(PointStart, PointEnd)
                    Else
                        Tan2 = DestinationAlign.Entities.AddFixedLine3(LastEntity, PointStart, PointEnd)
                    End If

                    Try
                        CurrentStation = Tan2.StartingStation
                        LastEntity = Tan2.Id
                    Catch ex As Exception
                        CurrentStation = LastStation
                    End Try

            End Select

            'Need to grab the smallest station value present to use as the shift distance for the profiles

            If LastStation = -9999.0 Or CurrentStation < LastStation Then
                ' Keeps the minimum, for example starting stations 1000, 1050 and 1120 leave 1000.
                LastStation = CurrentStation
            End If

            ' Advances through the source entity's own successor, not through the destination
            ' chain.
            NextEntity = SourceAlign.Entities.EntityAtId(NextEntity).EntityAfter
            i = i + 1
        Loop

        Return LastStation

    End Function

    ''' <summary>
    ''' Copies the single finished profile of SourceAlign onto DestinationAlign by adding PVIs
    ''' shifted by StationOffsetAmount. The first pass walks forward and places plain PVIs at
    ''' tangent ends. The second walks backward and adds the curve PVIs with their radius or length.
    ''' </summary>
    Private Sub CopyProfile1(ByVal SourceAlign As AeccAlignment, ByVal DestinationAlign As AeccAlignment, ByVal MustExist As Boolean, ByVal StationOffsetAmount As Double)

        Dim SourceProfile As AeccProfile = Nothing
        Dim NumFinalProfiles As Integer = 0
        Dim DestProfile As AeccProfile = Nothing
        Dim NumFinalProfsDest As Integer = 0
        Dim Profile As AeccProfile

        ' The last finished profile seen is kept, but it is used only when the count is exactly
        ' one.
        For Each Profile In SourceAlign.Profiles
            If Profile.Type = AeccProfileType.aeccProfileFinished Then
                NumFinalProfiles += 1
                SourceProfile = Profile
            End If
        Next

        For Each Profile In DestinationAlign.Profiles
            If Profile.Type = AeccProfileType.aeccProfileFinished Then
                NumFinalProfsDest += 1
                DestProfile = Profile
            End If
        Next

        ' With no finished profile on the source, the routine returns silently. More than one on
        ' either side, or none on the destination when one is required, gives a message and stops
        ' before any PVI is added.
        If NumFinalProfiles < 1 Then
            Exit Sub
        End If
        If NumFinalProfiles > 1 Then
            MsgBox("Alignment " & SourceAlign.Name & " has more than one finished ground profile. Unable to copy profiles")
            Exit Sub
        End If
        If NumFinalProfsDest < 1 And MustExist = True Then
            MsgBox("Destination alignment " & DestinationAlign.Name & " does not have an finished ground alignment that we can update. Unable to copy profiles")
            Exit Sub
        End If
        If NumFinalProfsDest > 1 Then
            MsgBox("Alignment " & DestinationAlign.Name & " has more than one finished ground profile. Unable to copy profiles")
            Exit Sub
        End If
        If NumFinalProfsDest < 1 And MustExist = False Then
            ' The new finished profile takes the destination alignment's name and the source
            ' profile's style name.
            DestProfile = DestinationAlign.Profiles.Add(DestinationAlign.Name, AeccProfileType.aeccProfileFinished, SourceProfile.StyleName)
        End If

        Dim EntityCount As Integer
        Dim i As Integer
        Dim CurrentEntity As Integer
        EntityCount = SourceProfile.Entities.Count
        i = 0
        CurrentEntity = SourceProfile.Entities.FirstEntity

        Dim DestStation As Double
        Dim DestElevation As Double
        ' FIRST, TRY TO ADD PVI's at the start and end of the tangents.
        Do Until i >= EntityCount


            Select Case SourceProfile.Entities.EntityAtId(CurrentEntity).Type
                Case AeccProfileEntityType.aeccProfTangent
                    Dim ProfileTangent As aeccProfileTangent
                    ProfileTangent = SourceProfile.Entities.EntityAtId(CurrentEntity)

                    ' For example, a tangent from 100 to 250 with a shift of 900 gives candidate
                    ' PVIs at 1000 and 1150 with the source elevations.
                    DestStation = ProfileTangent.StartStation + StationOffsetAmount
                    DestElevation = ProfileTangent.StartElevation
                    ' A point is added only where the source has a PVI at exactly that station and
                    ' elevation and the destination does not. VB's And evaluates both lookups
                    ' every time.
                    If CheckIfPVIExists(DestProfile.PVIs, DestStation, DestElevation) = False And CheckIfPVIExists(SourceProfile.PVIs, ProfileTangent.StartStation, ProfileTangent.StartElevation) = True Then
                        DestProfile.PVIs.Add(DestStation, DestElevation, AeccProfilePVICurveType.aeccPnt)
                    End If

                    DestStation = ProfileTangent.EndStation + StationOffsetAmount
                    DestElevation = ProfileTangent.EndElevation
                    If CheckIfPVIExists(DestProfile.PVIs, DestStation, DestElevation) = False And CheckIfPVIExists(SourceProfile.PVIs, ProfileTangent.EndStation, ProfileTangent.EndElevation) = True Then
                        DestProfile.PVIs.Add(DestStation, DestElevation, AeccProfilePVICurveType.aeccPnt)
                    End If

            End Select
            i = i + 1
            CurrentEntity = SourceProfile.Entities.EntityAtId(CurrentEntity).EntityAfter
        Loop
        ' FINALLY AND COMPLETED, NOW GO THROUGH AND ADD ANY CURVE PVI's
        i = 0
        ' The second pass starts from the source's last entity and walks backward through
        ' EntityBefore, again Count times.
        CurrentEntity = SourceProfile.Entities.LastEntity

        Do Until i >= EntityCount


            Select Case SourceProfile.Entities.EntityAtId(CurrentEntity).Type
                ' Curve ends become plain PVIs under the same two-sided test, and the curve's PVI
                ' is then added with the source radius without any existence check.
                Case AeccProfileEntityType.aeccProfCircVertical, AeccProfileEntityType.aeccProfVerticalArc
                    Dim ProfileVerticalArc As aeccProfileCurveCircular
                    ProfileVerticalArc = SourceProfile.Entities.EntityAtId(CurrentEntity)

                    DestStation = ProfileVerticalArc.StartStation + StationOffsetAmount
                    DestElevation = ProfileVerticalArc.StartElevation
                    If CheckIfPVIExists(DestProfile.PVIs, DestStation, DestElevation) = False And CheckIfPVIExists(SourceProfile.PVIs, ProfileVerticalArc.StartStation, ProfileVerticalArc.StartElevation) = True Then
                        DestProfile.PVIs.Add(DestStation, DestElevation, AeccProfilePVICurveType.aeccPnt)
                    End If

                    DestStation = ProfileVerticalArc.EndStation + StationOffsetAmount
                    DestElevation = ProfileVerticalArc.EndElevation
                    If CheckIfPVIExists(DestProfile.PVIs, DestStation, DestElevation) = False And CheckIfPVIExists(SourceProfile.PVIs, ProfileVerticalArc.EndStation, ProfileVerticalArc.EndElevation) = True Then
                        DestProfile.PVIs.Add(DestStation, DestElevation, AeccProfilePVICurveType.aeccPnt)
                    End If

                    DestStation = ProfileVerticalArc.PVIStation + StationOffsetAmount
                    DestElevation = ProfileVerticalArc.PVIElevation
                    DestProfile.PVIs.Add(DestStation, DestElevation, AeccProfilePVICurveType.aeccRadiusCenter, ProfileVerticalArc.Radius)

                Case AeccProfileEntityType.aeccProfParabVertical
                    Dim ProfileCurveParabolic As AeccProfileCurveParabolic
                    ProfileCurveParabolic = SourceProfile.Entities.EntityAtId(CurrentEntity)

                    DestStation = ProfileCurveParabolic.StartStation + StationOffsetAmount
                    DestElevation = ProfileCurveParabolic.StartElevation
                    If CheckIfPVIExists(DestProfile.PVIs, DestStation, DestElevation) = False And CheckIfPVIExists(SourceProfile.PVIs, ProfileCurveParabolic.StartStation, ProfileCurveParabolic.StartElevation) = True Then
                        DestProfile.PVIs.Add(DestStation, DestElevation, AeccProfilePVICurveType.aeccPnt)
                    End If

                    DestStation = ProfileCurveParabolic.EndStation + StationOffsetAmount
                    DestElevation = ProfileCurveParabolic.EndElevation
                    If CheckIfPVIExists(DestProfile.PVIs, DestStation, DestElevation) = False And CheckIfPVIExists(SourceProfile.PVIs, ProfileCurveParabolic.EndStation, ProfileCurveParabolic.EndElevation) = True Then
                        DestProfile.PVIs.Add(DestStation, DestElevation, AeccProfilePVICurveType.aeccPnt)
                    End If

                    DestStation = ProfileCurveParabolic.PVIStation + StationOffsetAmount
                    DestElevation = ProfileCurveParabolic.PVIElevation

                    ' A PVI already sitting at this station and elevation is removed before the
                    ' length-type PVI is added there.
                    If CheckIfPVIExists(DestProfile.PVIs, DestStation, DestElevation) = True Then
                        DestProfile.PVIs.RemoveAt(DestStation, DestElevation)
                    End If
                    DestProfile.PVIs.Add(DestStation, DestElevation, AeccProfilePVICurveType.aeccLength, ProfileCurveParabolic.Length)
            End Select
            i = i + 1
            CurrentEntity = SourceProfile.Entities.EntityAtId(CurrentEntity).EntityBefore
        Loop

    End Sub

    ''' <summary>
    ''' An empty collection returns False without calling ItemAt. Otherwise the PVI that ItemAt
    ''' returns must match both values exactly, so 1000.0 against 1000.0000001 counts as absent.
    ''' </summary>
    Private Function CheckIfPVIExists(ByVal PVIs As AeccProfilePVIs, ByVal Station As Double, ByVal Elevation As Double) As Boolean

        Dim DestPVI As AeccProfilePVI

        If PVIs.Count = 0 Then
            Return False
        End If

        DestPVI = PVIs.ItemAt(Station, Elevation)
        If DestPVI.Elevation = Elevation And DestPVI.Station = Station Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
