' Joins two Civil 3D alignments picked from lists that are filled from the active document's site
' and siteless alignments. In ADD mode the second alignment's geometry is appended onto the first.
' In NEW mode a new siteless alignment first receives a copy of the first alignment, then the
' second is appended. When the end of the growing alignment and the start of the appended one are
' apart, a connecting line is inserted between them. The finished ground profile is then carried
' across, with the appended alignment's PVIs shifted by a station offset. Option Compare Text
' makes every string comparison here case-insensitive, including the alignment name matching and
' the "ADD"/"NEW" checks.
Option Compare Text

Imports Autodesk

Public Class frmJoinAlignments
    ''' <summary>
    ''' Public so the caller can read them after the form hides. ReturnMethod is reset to "CANCEL"
    ''' on load and becomes "OK" only once every check in cmdOk_Click passes.
    ''' </summary>
    Public ReturnMethod, FirstAlignmentName, SecondAlignmentName As String
    ''' <summary>
    ''' Holds "ADD" (extend the first alignment in place) or "NEW" (build a separate alignment);
    ''' JoinAlignments branches on it.
    ''' </summary>
    Public AddOrCreate As String
    ''' <summary>
    ''' Set to an empty string in ADD mode; in NEW mode it holds the textbox text, which must not be
    ''' empty.
    ''' </summary>
    Public NewAlignName As String

    ''' <summary>
    ''' The name textbox is editable only while the "new alignment" option is chosen, because ADD
    ''' mode ignores the name.
    ''' </summary>
    Private Sub rbnew_CheckedChanged(sender As Object, e As EventArgs) Handles rbnew.CheckedChanged
        If rbnew.Checked Then
            txtNewAlignName.Enabled = True
        Else
            txtNewAlignName.Enabled = False
        End If

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ReturnMethod = "CANCEL"
        ' Hiding rather than closing keeps the instance alive, so the caller can still read
        ' ReturnMethod and the other public fields.
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' SelectedIndex is -1 while nothing is selected, so each list must have a selection before
        ' anything else runs.
        If lstFirst.SelectedIndex < 0 Then
            MsgBox("You must select a first alignment")
            Exit Sub
        End If

        If lstSecond.SelectedIndex < 0 Then
            MsgBox("You must selec a second alignment")
            Exit Sub
        End If

        ' The list items are the plain alignment names added in Load, so these strings are what
        ' JoinAlignments matches against.
        FirstAlignmentName = lstFirst.Items(lstFirst.SelectedIndex).ToString
        SecondAlignmentName = lstSecond.Items(lstSecond.SelectedIndex).ToString

        If rbAdd.Checked Then
            AddOrCreate = "ADD"
            NewAlignName = ""
        Else
            AddOrCreate = "NEW"
            NewAlignName = txtNewAlignName.Text
        End If

        ' Because of Option Compare Text, names that differ only in letter case count as the same
        ' alignment here. This check comes after the mode fields are set, so those fields can
        ' change even when validation stops the join.
        If FirstAlignmentName = SecondAlignmentName Then
            MsgBox("First and Second alignment must be different alignments", vbOKOnly, "Error")
            Exit Sub
        End If
        If AddOrCreate = "NEW" And NewAlignName = "" Then
            MsgBox("You must supply a name for the new alignment", vbOKOnly, "Error")
            Exit Sub
        End If
        ' Only reached once all checks pass; any earlier Exit Sub leaves the form open and
        ' ReturnMethod unchanged.
        ReturnMethod = "OK"

        ' The join runs inside the form before it hides, so the drawing is already modified by the
        ' time the caller sees "OK".
        Call JoinAlignments(FirstAlignmentName, SecondAlignmentName, AddOrCreate, NewAlignName)
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Both lists get identical contents in the same order: alignments of every site first, then
    ''' the siteless ones. Two alignments with the same name would show up as two entries.
    ''' </summary>
    Private Sub frmJoinAlignments_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim AeccDoc As AECC.Interop.UiLand.AeccDocument
        Dim AeccSite As AECC.Interop.Land.AeccSite
        Dim AeccAlignment As AECC.Interop.Land.AeccAlignment
        ' Defaulting to CANCEL means that closing the form any way other than a successful OK
        ' reads as a cancel to the caller.
        ReturnMethod = "CANCEL"
        AeccDoc = ceApp.AeccCOMApp.ActiveDocument
        For Each AeccSite In AeccDoc.Sites
            For Each AeccAlignment In AeccSite.Alignments
                lstFirst.Items.Add(AeccAlignment.Name)
                lstSecond.Items.Add(AeccAlignment.Name)
            Next AeccAlignment
        Next AeccSite

        For Each AeccAlignment In AeccDoc.AlignmentsSiteless
            lstFirst.Items.Add(AeccAlignment.Name)
            lstSecond.Items.Add(AeccAlignment.Name)
        Next AeccAlignment
    End Sub

    ''' <summary>
    ''' Looks up both alignments by name, picks or builds the destination, links its end to the
    ''' source's start, then appends the source's geometry and profile. In ADD mode the first
    ''' alignment itself is modified; in NEW mode it is left unchanged.
    ''' </summary>
    Private Sub JoinAlignments(Align1Name As String, Align2Name As String, AddorCreate As String, NewAlignName As String)
        Dim AeccDoc As AECC.Interop.UiLand.AeccDocument
        Dim AeccTargetAlign As AECC.Interop.Land.AeccAlignment = Nothing
        Dim AeccSourceAlign As AECC.Interop.Land.AeccAlignment = Nothing
        Dim AeccDestinationAlign As AECC.Interop.Land.AeccAlignment
        Dim AeccSite As AECC.Interop.Land.AeccSite
        Dim AeccAlignment As AECC.Interop.Land.AeccAlignment
        Dim Align1Start, Align2Start As Double()
        Dim NewAlignLayer, NewAlignStyleName, NewAlignLabelStyleName As String
        Dim ConnectionStation As Double

        'Find the input alignments
        AeccDoc = ceApp.AeccCOMApp.ActiveDocument
        ' The loops never exit early, so the last alignment with a matching name wins, and a
        ' siteless alignment scanned later replaces a site one of the same name.
        For Each AeccSite In AeccDoc.Sites
            For Each AeccAlignment In AeccSite.Alignments
                If AeccAlignment.Name = Align1Name Then
                    AeccTargetAlign = AeccAlignment
                End If
                If AeccAlignment.Name = Align2Name Then
                    AeccSourceAlign = AeccAlignment
                End If
            Next AeccAlignment
        Next AeccSite

        For Each AeccAlignment In AeccDoc.AlignmentsSiteless
            If AeccAlignment.Name = Align1Name Then
                AeccTargetAlign = AeccAlignment
            End If
            If AeccAlignment.Name = Align2Name Then
                AeccSourceAlign = AeccAlignment
            End If
        Next AeccAlignment

        If AddorCreate = "NEW" Then
            ' The new alignment takes the first alignment's layer and style, so it looks like the
            ' alignment it copies.
            NewAlignLayer = AeccTargetAlign.Layer.ToString

            'Get style and label set name
            NewAlignStyleName = AeccTargetAlign.Style.Name
            ' Uses the first label style set in the document's collection, whatever that happens
            ' to be.
            NewAlignLabelStyleName = AeccDoc.AlignmentLabelStyleSets(0).Name

            ' Created as a siteless alignment, then filled with a copy of the target's geometry
            ' and its finished ground profile.
            AeccDestinationAlign = AeccDoc.AlignmentsSiteless.Add(NewAlignName, NewAlignLayer, NewAlignStyleName, NewAlignLabelStyleName)
            Call CopyEntities(AeccTargetAlign, AeccDestinationAlign)
            ' Offset 0 gives each copied PVI the same station value it had on the target
            ' alignment. MustExist is False, so a finished ground profile is created on the new
            ' alignment when it has none.
            Call CopyProfile1(AeccTargetAlign, AeccDestinationAlign, False, 0)
        Else
            ' In ADD mode the destination is the target itself, so the steps below extend the
            ' first alignment directly.
            AeccDestinationAlign = AeccTargetAlign
        End If

        ' ReDim (2) gives three elements (0 to 2); PointLocation fills easting and northing, and
        ' the elevation slot stays 0.
        ReDim Align1Start(2)
        ReDim Align2Start(2)

        ' Offset 0 at the ending station gives the destination's end point. The next line gives
        ' the source's start point the same way.
        AeccDestinationAlign.PointLocation(AeccDestinationAlign.EndingStation, 0, Align1Start(0), Align1Start(1))
        AeccSourceAlign.PointLocation(AeccSourceAlign.StartingStation, 0, Align2Start(0), Align2Start(1))

        'Add the connecting tangent if the align ends don't match
        If Math.Abs(Align1Start(0) - Align2Start(0)) > 0.01 Or Math.Abs(Align1Start(1) - Align2Start(1)) > 0.01 Then
            ' The gap line hangs off the destination's current last entity, so the source's
            ' entities copied next chain on after it.
            AeccDestinationAlign.Entities.AddFixedLine3(AeccDestinationAlign.Entities.LastEntity, Align1Start, Align2Start)
        End If


        ' The lowest starting station among the copied entities, less the source's starting
        ' station, becomes the offset for the source profile. If the copied geometry starts at
        ' station 1250 and the source starts at 0 with a PVI at station 50, that PVI lands at 1300.
        ConnectionStation = CopyEntities(AeccSourceAlign, AeccDestinationAlign) - AeccSourceAlign.StartingStation

        ' MustExist is True, so profile copying stops with a message unless the destination
        ' already has exactly one finished ground profile or gains one first.
        Call CopyProfile1(AeccSourceAlign, AeccDestinationAlign, True, ConnectionStation)


    End Sub

    ''' <summary>
    ''' Walks the source entities from FirstEntity through EntityAfter, Count times. Each arc,
    ''' spiral or tangent is rebuilt as a fixed entity attached to the destination entity added just
    ''' before it, so the copies form one chain. The result is the lowest starting station among the
    ''' new entities. An empty source returns -9999.
    ''' </summary>
    Private Function CopyEntities(SourceAlign As AECC.Interop.Land.AeccAlignment, DestinationAlign As AECC.Interop.Land.AeccAlignment) As Double
        'Copies entities from SOurceAlign into DestinationAlign
        'It then returns the station of the first entity created
        Dim AlignCount, Iterator, CurrentEnt As Integer
        Dim EntityType As AECC.Interop.Land.AeccAlignmentEntityType
        Dim SourceArc As AECC.Interop.Land.AeccAlignmentArc
        Dim DestArc As AECC.Interop.Land.AeccAlignmentArc
        Dim SourceSpiral As AECC.Interop.Land.AeccAlignmentSpiral
        Dim DestSpiral As AECC.Interop.Land.AeccAlignmentSpiral
        Dim SourceTangent As AECC.Interop.Land.AeccAlignmentTangent
        Dim DestinationTangent As AECC.Interop.Land.AeccAlignmentTangent

        Dim ArcStartLocation(), ArcEndLocation() As Double
        Dim StartSpiralLocation(), PISpiralLocation() As Double
        Dim TangentStartLocation(), TangentEndLocation() As Double

        Dim ArcStart As Double
        Dim ReturnVal As Double

        Dim ArcClockwise As Boolean

        ' -9999 marks that no station has been recorded yet; the minimum check at the end of the
        ' loop treats it as unset.
        ReturnVal = -9999

        AlignCount = SourceAlign.Entities.Count
        Iterator = 0
        CurrentEnt = SourceAlign.Entities.FirstEntity
        Dim LastEntityAdded As Integer
        LastEntityAdded = -1

        ' Seeding from the destination's last entity makes the first copied entity attach to the
        ' geometry already there. This overrides the -1 set just above.
        LastEntityAdded = DestinationAlign.Entities.LastEntity

        Do While Iterator < AlignCount
            EntityType = SourceAlign.Entities.EntityAtId(CurrentEnt).Type
            Select Case EntityType
                Case AECC.Interop.Land.AeccAlignmentEntityType.aeccArc
                    ReDim ArcStartLocation(2)
                    ReDim ArcEndLocation(2)

                    SourceArc = SourceAlign.Entities.EntityAtId(CurrentEnt)
                    ArcEndLocation(0) = SourceArc.EndEasting
                    ArcEndLocation(1) = SourceArc.EndNorthing
                    ArcEndLocation(2) = 0

                    ' The arc is defined by attaching to the previous destination entity and
                    ' passing through the source arc's end point. Only the end point is taken from
                    ' the source arc.
                    DestArc = DestinationAlign.Entities.AddFixedCurve8(LastEntityAdded, ArcEndLocation)
                    Try
                        ArcStart = DestArc.StartingStation
                        LastEntityAdded = DestArc.Id
                    Catch ex As Exception
                        ArcStart = ReturnVal
                    End Try

                Case AECC.Interop.Land.AeccAlignmentEntityType.aeccSpiral
                    ReDim StartSpiralLocation(2)
                    ReDim PISpiralLocation(2)
                    SourceSpiral = SourceAlign.Entities.EntityAtId(CurrentEnt)

                    StartSpiralLocation(0) = SourceSpiral.StartEasting
                    StartSpiralLocation(1) = SourceSpiral.StartNorthing
                    StartSpiralLocation(2) = 0

                    PISpiralLocation(0) = SourceSpiral.SPIEasting
                    PISpiralLocation(1) = SourceSpiral.SPINorthing
                    PISpiralLocation(2) = 0

                    ' A right-hand spiral is passed as clockwise; any other direction counts as
                    ' counterclockwise.
                    If SourceSpiral.Direction = Autodesk.AECC.Interop.Land.AeccAlignmentSpiralDirectionType.aeccAlignmentSpiralDirectionRight Then
                        ArcClockwise = True
                    Else
                        ArcClockwise = False
                    End If

                    ' Unlike the arc, the spiral is rebuilt from the source's start point, spiral
                    ' PI point, both radii, length, direction and spiral type.
                    DestSpiral = DestinationAlign.Entities.AddFixedSpiral2(LastEntityAdded, StartSpiralLocation, PISpiralLocation, SourceSpiral.RadiusIn, SourceSpiral.RadiusOut, SourceSpiral.Length, ArcClockwise, SourceSpiral.SpiralType)
                    ArcStart = DestSpiral.StartingStation
                    LastEntityAdded = DestSpiral.Id
                Case AECC.Interop.Land.AeccAlignmentEntityType.aeccTangent
                    ReDim TangentStartLocation(2)
                    ReDim TangentEndLocation(2)
                    SourceTangent = SourceAlign.Entities.EntityAtId(CurrentEnt)
                    TangentStartLocation(0) = SourceTangent.StartEasting
                    TangentStartLocation(1) = SourceTangent.StartNorthing
                    TangentStartLocation(2) = 0

                    TangentEndLocation(0) = SourceTangent.EndEasting
                    TangentEndLocation(1) = SourceTangent.EndNorthing
                    TangentEndLocation(2) = 0
                    ' When LastEntityAdded is -1, there is nothing to attach to, so the tangent is
                    ' built on its own from its two end points. Otherwise it is attached after the
                    ' previous entity.
                    If LastEntityAdded = -1 Then
                        DestinationTangent = DestinationAlign.Entities.AddFixedLine1(TangentStartLocation, TangentEndLocation)
                    Else
                        DestinationTangent = DestinationAlign.Entities.AddFixedLine3(LastEntityAdded, TangentStartLocation, TangentEndLocation)
                    End If
                    Try
                        ArcStart = DestinationTangent.StartingStation
                        LastEntityAdded = DestinationTangent.Id
                    Catch ex As Exception
                        ArcStart = ReturnVal
                    End Try
            End Select
            ' Keeps the smallest starting station seen. New entities starting at 1250, 1400 and
            ' 1600 give 1250.
            If ReturnVal = -9999 Or ArcStart < ReturnVal Then
                ReturnVal = ArcStart
            End If
            ' The next entity comes from the source chain, not from collection order. The Count
            ' limit stops the walk.
            CurrentEnt = SourceAlign.Entities.EntityAtId(CurrentEnt).EntityAfter
            Iterator += 1
        Loop

        Return ReturnVal
    End Function

    ''' <summary>
    ''' Copies the single finished ground profile from the source onto the destination, adding
    ''' StationOffsetAmount to every station. A first, forward pass adds tangent end points as plain
    ''' PVIs. A second, backward pass adds circular and symmetric parabolic curves as curved PVIs. A
    ''' source without a finished ground profile causes nothing to happen, and no message is shown.
    ''' </summary>
    Private Sub CopyProfile1(SourceAlign As AECC.Interop.Land.AeccAlignment, DestinationAlign As AECC.Interop.Land.AeccAlignment, MustExist As Boolean, StationOffsetAmount As Double)

        Dim SourceFG, DestFG As AECC.Interop.Land.AeccProfile
        Dim Profile As AECC.Interop.Land.AeccProfile
        Dim SourceFGCount, CurrentEnt, DestFGCount As Integer
        Dim NewStartStation, NewEndStation, NewStartElevation, NewEndElevation As Double
        Dim PVIStation, PVIEnvelope As Double

        'Find the finished ground profiles
        SourceFGCount = 0
        DestFGCount = 0
        ' Counting every finished ground profile, rather than stopping at the first, lets the
        ' checks below reject alignments that have more than one.
        For Each Profile In SourceAlign.Profiles
            If Profile.Type = AECC.Interop.Land.AeccProfileType.aeccFinishedGround Then
                SourceFGCount += 1
                SourceFG = Profile
            End If
        Next Profile

        For Each Profile In DestinationAlign.Profiles
            If Profile.Type = AECC.Interop.Land.AeccProfileType.aeccFinishedGround Then
                DestFGCount += 1
                DestFG = Profile
            End If
        Next Profile

        If SourceFGCount >= 1 Then
            If SourceFGCount > 1 Then
                MsgBox("Alignment " & SourceAlign.Name & " has more than one finished ground profile. Unable to copy profiles")
                Exit Sub
            End If
            If DestFGCount < 1 And MustExist Then
                MsgBox("Destination alignment " & DestinationAlign.Name & " does not have an finished ground alignment that we can update. Unable to copy profiles")
                Exit Sub
            End If
            If DestFGCount > 1 Then
                MsgBox("Alignment " & SourceAlign.Name & " has more than one finished ground profile. Unable to copy profiles")
                Exit Sub
            End If
            If DestFGCount < 1 And Not MustExist Then
                ' The created profile is named after the destination alignment and uses the source
                ' profile's style.
                DestFG = DestinationAlign.Profiles.Add(DestinationAlign.Name, Autodesk.AECC.Interop.Land.AeccProfileType.aeccFinishedGround, SourceFG.StyleName)
            End If
            'Now that we know there is exactly one source fg and one dest fg
            'let's get to work
            'loop through the profile entities
            Dim EntityCount, Iterator As Integer
            Dim TangentProfile As Autodesk.AECC.Interop.Land.aeccProfileTangent
            Dim ParabolicProfile As Autodesk.AECC.Interop.Land.AeccProfileCurveParabolic
            Dim AsymmetricProfile As Autodesk.AECC.Interop.Land.AeccProfileCurveAsymmetric
            Dim CircularProfile As Autodesk.AECC.Interop.Land.aeccProfileCurveCircular
            Dim EntityType As AECC.Interop.Land.AeccProfileEntityType

            EntityCount = SourceFG.Entities.Count
            Iterator = 0
            'We will first loop where we add elevation tangent points
            CurrentEnt = SourceFG.Entities.FirstEntity
            Do While Iterator < EntityCount
                EntityType = SourceFG.Entities.EntityAtId(CurrentEnt).Type
                Select Case EntityType
                    Case AECC.Interop.Land.AeccProfileEntityType.aeccProfileEntityTangent
                        TangentProfile = SourceFG.Entities.EntityAtId(CurrentEnt)
                        NewStartStation = TangentProfile.StartStation + StationOffsetAmount
                        NewStartElevation = TangentProfile.StartElevation
                        ' A PVI is added only if the source has a PVI at the original station and
                        ' elevation and the destination has none at the shifted station. With
                        ' offset 1250, a tangent starting at station 100 and elevation 52.3 gives
                        ' a PVI at station 1350 and elevation 52.3.
                        If Not CheckIfPVIExists(DestFG.PVIs, NewStartStation, NewStartElevation) And CheckIfPVIExists(SourceFG.PVIs, TangentProfile.StartStation, TangentProfile.StartElevation) Then
                            DestFG.PVIs.Add(NewStartStation, NewStartElevation, AECC.Interop.Land.AeccProfilePVICurveType.aeccProfileTangent)
                        End If
                        NewEndStation = TangentProfile.EndStation + StationOffsetAmount
                        NewEndElevation = TangentProfile.EndElevation
                        If Not CheckIfPVIExists(DestFG.PVIs, NewEndStation, NewEndElevation) And CheckIfPVIExists(SourceFG.PVIs, TangentProfile.EndStation, TangentProfile.EndElevation) Then
                            DestFG.PVIs.Add(NewEndStation, NewEndElevation, AECC.Interop.Land.AeccProfilePVICurveType.aeccProfileTangent)
                        End If
                End Select
                Iterator += 1
                CurrentEnt = SourceFG.Entities.EntityAtId(CurrentEnt).EntityAfter
            Loop

            'Now loop through the other direction adding the vertical curves
            Iterator = 0
            ' The second pass walks backward from LastEntity through EntityBefore, over the same
            ' number of entities as the first pass.
            CurrentEnt = SourceFG.Entities.LastEntity
            Do While Iterator < EntityCount
                EntityType = SourceFG.Entities.EntityAtId(CurrentEnt).Type
                Select Case EntityType
                    Case AECC.Interop.Land.AeccProfileEntityType.aeccProfileEntityCurveAsymmetricParabola
                        'Currently no need to handle, because both profile will either have elevation tangents or both have asymmetric
                        AsymmetricProfile = SourceFG.Entities.EntityAtId(CurrentEnt)
                    Case AECC.Interop.Land.AeccProfileEntityType.aeccProfileEntityCurveCircular
                        'For a circlar curve, we add the entering and exiting tangent pvis, and then add the SVI.
                        CircularProfile = SourceFG.Entities.EntityAtId(CurrentEnt)

                        NewStartStation = CircularProfile.StartStation + StationOffsetAmount
                        NewStartElevation = CircularProfile.StartElevation
                        ' As in the parabola case below, the entering and exiting PVIs are added only
                        ' where the source has them and the destination does not.
                        If Not CheckIfPVIExists(DestFG.PVIs, NewStartStation, NewStartElevation) And CheckIfPVIExists(SourceFG.PVIs, CircularProfile.StartStation, CircularProfile.StartElevation) Then
                            DestFG.PVIs.Add(NewStartStation, NewStartElevation, AECC.Interop.Land.AeccProfilePVICurveType.aeccProfileTangent)
                        End If

                        NewEndStation = CircularProfile.EndStation + StationOffsetAmount
                        NewEndElevation = CircularProfile.EndElevation
                        If Not CheckIfPVIExists(DestFG.PVIs, NewEndStation, NewEndElevation) And CheckIfPVIExists(SourceFG.PVIs, CircularProfile.EndStation, CircularProfile.EndElevation) Then
                            DestFG.PVIs.Add(NewEndStation, NewEndElevation, AECC.Interop.Land.AeccProfilePVICurveType.aeccProfileTangent)
                        End If

                        PVIStation = CircularProfile.PVIStation + StationOffsetAmount
                        PVIEnvelope = CircularProfile.PVIElevation
                        ' The curve's PVI is added with its radius and no existence check, unlike
                        ' the entering and exiting PVIs above.
                        DestFG.PVIs.Add(PVIStation, PVIEnvelope, AECC.Interop.Land.AeccProfilePVICurveType.aeccProfileArc, CircularProfile.Radius)
                    Case AECC.Interop.Land.AeccProfileEntityType.aeccProfileEntityCurveSymmetricParabola
                        'in other cases, we want to delete the pvis corresponding to the entering and exiting tangent,and then add a new pvi earlier(?) in case the entering tangent had already been added
                        ParabolicProfile = SourceFG.Entities.EntityAtId(CurrentEnt)

                        NewStartStation = ParabolicProfile.StartStation + StationOffsetAmount
                        NewStartElevation = ParabolicProfile.StartElevation
                        If Not CheckIfPVIExists(DestFG.PVIs, NewStartStation, NewStartElevation) And CheckIfPVIExists(SourceFG.PVIs, ParabolicProfile.StartStation, ParabolicProfile.StartElevation) Then
                            DestFG.PVIs.Add(NewStartStation, NewStartElevation, AECC.Interop.Land.AeccProfilePVICurveType.aeccProfileTangent)
                        End If

                        NewEndStation = ParabolicProfile.EndStation + StationOffsetAmount
                        NewEndElevation = ParabolicProfile.EndElevation
                        If Not CheckIfPVIExists(DestFG.PVIs, NewEndStation, NewEndElevation) And CheckIfPVIExists(SourceFG.PVIs, ParabolicProfile.EndStation, ParabolicProfile.EndElevation) Then
                            DestFG.PVIs.Add(NewEndStation, NewEndElevation, AECC.Interop.Land.AeccProfilePVICurveType.aeccProfileTangent)
                        End If

                        PVIStation = ParabolicProfile.PVIStation + StationOffsetAmount
                        PVIEnvelope = ParabolicProfile.PVIElevation
                        ' Any plain PVI already at this location, for example one added by the
                        ' tangent pass, is removed, so the re-added PVI carries the parabola
                        ' length.
                        If CheckIfPVIExists(DestFG.PVIs, PVIStation, PVIEnvelope) Then
                            DestFG.PVIs.RemoveAt(PVIStation, PVIEnvelope)
                        End If

                        DestFG.PVIs.Add(PVIStation, PVIEnvelope, AECC.Interop.Land.AeccProfilePVICurveType.aeccParabola, ParabolicProfile.Length)
                End Select

                Iterator += 1
                CurrentEnt = SourceFG.Entities.EntityAtId(CurrentEnt).EntityBefore
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Returns False for an empty collection without calling ItemAt. Otherwise it takes the PVI
    ''' that ItemAt returns for the location and requires both station and elevation to match
    ''' exactly. Because the test is exact Double equality, 1350.0000001 does not match 1350.
    ''' </summary>
    Private Function CheckIfPVIExists(PVIs As AECC.Interop.Land.AeccProfilePVIs, Station As Double, Elevation As Double) As Boolean
        'Checks if a PVI exists along the profile at the given location
        Dim CheckPVI As AECC.Interop.Land.AeccProfilePVI
        If PVIs.Count = 0 Then
            Return False
        End If
        CheckPVI = PVIs.ItemAt(Station, Elevation)
        If CheckPVI.Elevation = Elevation And CheckPVI.Station = Station Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
