' Lets the user pick two alignments in the active drawing and join the second onto the end of the
' first, either in place or in a new siteless alignment. On load, both lists are filled with the
' same alignment names. OK validates the choices, stores them in the public fields and calls
' JoinAlignments before hiding. JoinAlignments turns the names into alignment objects and can
' first build a new alignment seeded from the first one. It bridges any end-to-start gap with a
' fixed line, then appends the second alignment's entities and its finished-ground PVIs, with
' stations shifted by the offset that CopyEntities reports.
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand

Public Class frmJoinAlignments

    ''' <summary>
    ''' Set to "CANCEL" on load and by Cancel, and to "OK" only once every check in cmdOk_Click
    ''' passes, so a form closed any other way still reads "CANCEL".
    ''' </summary>
    Public ReturnMethod As String
    Public FirstAlignmentName As String
    Public SecondAlignmentName As String
    ''' <summary>
    ''' Holds "ADD" when rbAdd is checked and "NEW" otherwise; NewAlignName is emptied for ADD.
    ''' </summary>
    Public AddOrCreate As String
    Public NewAlignName As String

    ''' <summary>
    ''' The name box is editable only while the new-alignment option is checked, and its text is
    ''' read only in the NEW case.
    ''' </summary>
    Private Sub rbnew_CheckedChanged(sender As Object, e As EventArgs) Handles rbnew.CheckedChanged
        If rbnew.Checked = True Then
            txtNewAlignName.Enabled = True
        Else
            txtNewAlignName.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Hide keeps the form instance, so its public fields stay readable after the dialog is
    ''' dismissed.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        'Canel was selected so hide and do nothing
        ReturnMethod = "CANCEL"
        Me.Hide()

    End Sub

    ''' <summary>
    ''' The checks run in this order: a first selection, a second selection, two different names,
    ''' then a name for NEW. Each failure shows a message and leaves the form open. The public name
    ''' fields may already be overwritten when a later check fails.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click

        If lstFirst.SelectedIndex < 0 Then
            MsgBox("You must select a first alignment")
            Exit Sub
        End If

        If lstSecond.SelectedIndex < 0 Then
            MsgBox("You must selec a second alignment")
            Exit Sub
        End If

        ' The list items are the alignment names added on load, so ToString returns the exact text
        ' that JoinAlignments matches against.
        FirstAlignmentName = lstFirst.Items(lstFirst.SelectedIndex).ToString
        SecondAlignmentName = lstSecond.Items(lstSecond.SelectedIndex).ToString

        If rbAdd.Checked = True Then
            AddOrCreate = "ADD"
            NewAlignName = ""
        Else
            AddOrCreate = "NEW"
            NewAlignName = txtNewAlignName.Text
        End If

        ' Alignments are compared by name only, so two alignments that share one name in different
        ' sites cannot be chosen as a pair.
        If FirstAlignmentName = SecondAlignmentName Then
            MsgBox("First and Second alignment must be different alignments", , "Error")
            Exit Sub
        End If

        ' Only an empty name is rejected; a name made of spaces passes.
        If AddOrCreate = "NEW" And NewAlignName = "" Then
            MsgBox("You must supply a name for the new alignment", , "Error")
            Exit Sub
        End If

        ReturnMethod = "OK"
        ' The join runs while the form is still shown and after ReturnMethod is already "OK".
        JoinAlignments(FirstAlignmentName, SecondAlignmentName, AddOrCreate, NewAlignName)


        Me.Hide()
    End Sub

    Private Sub frmJoinAlignments_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Default return method to Cancel and populate site lists
        ReturnMethod = "CANCEL"

        ' Both lists get the same names in the same order: alignments site by site, then siteless
        ' ones. A name used twice appears twice.
        Dim doc As AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim aecSite As AeccSite
        Dim aecAlign As AeccAlignment

        'Get a list of all sites
        For Each aecSite In doc.Sites
            For Each aecAlign In aecSite.Alignments
                lstFirst.Items.Add(aecAlign.Name)
                lstSecond.Items.Add(aecAlign.Name)
            Next
        Next

        'Get list of all Siteless alignemtns

        For Each aecAlign In doc.AlignmentsSiteless
            lstFirst.Items.Add(aecAlign.Name)
            lstSecond.Items.Add(aecAlign.Name)
        Next

    End Sub

    ''' <summary>
    ''' The order matters. The target is chosen or built first, any gap is measured against its
    ''' current end, and only then are the second alignment's entities appended and its profile
    ''' copied with the offset.
    ''' </summary>
    Private Sub JoinAlignments(Align1Name As String, Align2Name As String, AddOrCreateOption As String, NewAlignName As String)
        'Figure out first and second alignments

        Dim doc As AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim aecAlign1 As AeccAlignment
        Dim aecAlign2 As AeccAlignment
        Dim TargetAlign As AeccAlignment
        Dim aecSite As AeccSite
        Dim aecAlign As AeccAlignment
        Dim Entity2Station As Double

        ' Later matches overwrite earlier ones, so with duplicate names the last match wins, and a
        ' siteless alignment beats one in a site.
        For Each aecSite In doc.Sites
            For Each aecAlign In aecSite.Alignments
                If aecAlign.Name = Align1Name Then aecAlign1 = aecAlign
                If aecAlign.Name = Align2Name Then aecAlign2 = aecAlign
            Next
        Next

        For Each aecAlign In doc.AlignmentsSiteless
            If aecAlign.Name = Align1Name Then aecAlign1 = aecAlign
            If aecAlign.Name = Align2Name Then aecAlign2 = aecAlign
        Next

        ' The new siteless alignment takes the first alignment's layer and style and the
        ' document's first label style set. It then receives the first alignment's entities and
        ' profile at zero offset, with MustExist False so a finished-ground profile can be
        ' created. The first alignment itself is only read.
        If AddOrCreateOption = "NEW" Then
            Dim La As String = aecAlign1.Layer.ToString
            Dim StyleName = aecAlign1.Style.Name
            Dim LabelName = doc.AlignmentLabelStyleSets.Item(0).Name
            TargetAlign = doc.AlignmentsSiteless.Add(NewAlignName, La, StyleName, LabelName)

            CopyEntities(aecAlign1, TargetAlign)
            CopyProfile1(aecAlign1, TargetAlign, False, 0)
        Else
            ' In ADD mode the second alignment is appended directly onto the first alignment.
            TargetAlign = aecAlign1
        End If

        'Check for gap tangent
        Dim target(2) As Double
        Dim source(2) As Double

        ' Offset 0 gives the centerline easting and northing at the target's end and at the second
        ' alignment's start. The third element of each array stays 0.
        TargetAlign.PointLocation(TargetAlign.EndingStation, 0, target(0), target(1))
        aecAlign2.PointLocation(aecAlign2.StartingStation, 0, source(0), source(1))

        ' The 0.01 tolerance applies to each axis separately. For example, an end at (100, 50) and
        ' a start at (100.005, 50.02) differ by 0.02 in northing, so a fixed line is attached
        ' after the target's last entity to close the gap.
        If Math.Abs(target(0) - source(0)) > 0.01 Or Math.Abs(target(1) - source(1)) > 0.01 Then
            TargetAlign.Entities.AddFixedLine3(TargetAlign.Entities.LastEntity, target, source)
        End If

        ' The return value is the first station at which the second alignment's entities sit
        ' inside the target. Less the second alignment's starting station, it shifts its profile
        ' stations, so a PVI at 50 on an alignment starting at 0 with an offset of 1200 lands at
        ' 1250.
        Entity2Station = CopyEntities(aecAlign2, TargetAlign) - aecAlign2.StartingStation
        CopyProfile1(aecAlign2, TargetAlign, True, Entity2Station)

    End Sub

    ''' <summary>
    ''' Walks the source entities from FirstEntity through EntityAfter, Count times. Each one is
    ''' added to the destination as a fixed entity attached after the previously added one, starting
    ''' from the destination's last entity. Returns the smallest starting station among the added
    ''' entities, or -9999 if none were added.
    ''' </summary>
    Private Function CopyEntities(SourceAlign As AeccAlignment, DestinationAlign As AeccAlignment) As Double
        'This procedure copies the entities

        Dim SourceNumbE As Integer
        Dim SourceEntityID As Integer
        Dim CurrentingSourceEntity As Integer
        Dim ReturnStation As Double
        Dim TargetArc As AeccAlignmentArc
        Dim CurrentEntityStation As Double
        Dim TargetLine As AeccAlignmentTangent
        Dim CurrentSourceEntity As Integer

        ' -9999 means no station yet. The check after the Select takes the first station seen,
        ' then only smaller ones; for added entities starting at 1200, 1300 and 1450, the result
        ' is 1200.
        ReturnStation = -9999
        CurrentSourceEntity = -1
        'Get the first entity ID in the source alignment
        SourceEntityID = SourceAlign.Entities.FirstEntity

        'Get the last entity in the target alignment
        CurrentSourceEntity = DestinationAlign.Entities.LastEntity

        SourceNumbE = SourceAlign.Entities.Count
        CurrentingSourceEntity = 0

        Do While CurrentingSourceEntity < SourceNumbE

            Select Case SourceAlign.Entities.EntityAtId(SourceEntityID).Type

                ' Only the source arc's end point is passed to AddFixedCurve8, together with the
                ' id of the entity to attach after.
                Case AeccAlignmentEntityType.aeccArc
                    TargetArc = SourceAlign.Entities.EntityAtId(SourceEntityID)
                    Dim pt1() As Double
                    Dim pt2(2) As Double
                    pt1 = New Double(2) {TargetArc.EndEasting, TargetArc.EndNorthing, 0}
                    TargetArc = DestinationAlign.Entities.AddFixedCurve8(CurrentSourceEntity, pt1)
                    ' If the new arc's station or id cannot be read, the station falls back to the
                    ' current minimum so the result does not change, and the attach point stays on
                    ' the previous entity.
                    Try
                        CurrentEntityStation = TargetArc.StartingStation
                        CurrentSourceEntity = TargetArc.Id
                    Catch ex As Exception
                        CurrentEntityStation = ReturnStation
                    End Try

                Case AeccAlignmentEntityType.aeccSpiral

                    Dim SourceSpiral As AeccAlignmentSpiral = SourceAlign.Entities.EntityAtId(SourceEntityID)
                    Dim spiralpt1() As Double = New Double(2) {SourceSpiral.StartEasting, SourceSpiral.StartNorthing, 0}
                    Dim spiralpt2() As Double = New Double(2) {SourceSpiral.SPIEasting, SourceSpiral.SPINorthing, 0}
                    Dim rev As Boolean
                    ' rev is True only for right-hand spirals. It goes to AddFixedSpiral2 with the
                    ' source's start and SPI points, radii, length and spiral type.
                    If SourceSpiral.Direction = AeccAlignmentSpiralDirectionType.aeccAlignmentSpiralDirectionRight Then rev = True Else rev = False
                    Dim TargetSpiral As AeccAlignmentSpiral = DestinationAlign.Entities.AddFixedSpiral2(CurrentSourceEntity, spiralpt1, spiralpt2, SourceSpiral.RadiusIn, SourceSpiral.RadiusOut, SourceSpiral.Length, rev, SourceSpiral.SpiralType)
                    CurrentEntityStation = TargetSpiral.StartingStation
                    CurrentSourceEntity = TargetSpiral.Id

                Case AeccAlignmentEntityType.aeccTangent

                    TargetLine = SourceAlign.Entities.EntityAtId(SourceEntityID)
                    Dim pt1() As Double
                    Dim pt2() As Double
                    pt1 = New Double(2) {TargetLine.StartEasting, TargetLine.StartNorthing, 0}
                    pt2 = New Double(2) {TargetLine.EndEasting, TargetLine.EndNorthing, 0}
                    Dim TargetLine1 As AeccAlignmentTangent
                    ' A tangent is added unattached through AddFixedLine1 only while the attach id
                    ' is still -1. Otherwise it is added after that entity with both of the
                    ' source's end points.
                    If CurrentSourceEntity = -1 Then
                        TargetLine1 = DestinationAlign.Entities.AddFixedLine1(pt1, pt2)
                    Else
                        TargetLine1 = DestinationAlign.Entities.AddFixedLine3(CurrentSourceEntity, pt1, pt2)
                    End If

                    Try
                        CurrentEntityStation = TargetLine1.StartingStation
                        CurrentSourceEntity = TargetLine1.Id
                    Catch ex As Exception
                        CurrentEntityStation = ReturnStation
                    End Try

            End Select

            If ReturnStation = -9999 Or CurrentEntityStation < ReturnStation Then ReturnStation = CurrentEntityStation

            ' The walk is bounded by the entity count, not by the end of the chain, and follows
            ' each entity's EntityAfter link.
            SourceEntityID = SourceAlign.Entities.EntityAtId(SourceEntityID).EntityAfter

            CurrentingSourceEntity = CurrentingSourceEntity + 1

        Loop

        Return ReturnStation

    End Function

    ''' <summary>
    ''' Copies the source alignment's finished-ground profile onto the destination's, adding
    ''' StationOffsetAmount to every station. A first forward pass adds plain PVIs at tangent ends.
    ''' A second backward pass adds curve PVIs, each with its radius or length.
    ''' </summary>
    Private Sub CopyProfile1(SourceAlign As AeccAlignment, DestinationAlign As AeccAlignment, MustExist As Boolean, StationOffsetAmount As Double)

        'This copies all the entities of source aligment to the end of the target alignmnet.

        Dim TargetFG As AeccProfile
        Dim numb As Integer
        Dim SourceFGProfile As AeccProfile
        Dim NumbTarget As Integer
        Dim SourceProf As AeccProfile
        Dim Cnt As Integer
        Dim NumbSourceE As Integer
        Dim currentEntityID As Integer
        Dim FirstStation As Double
        Dim FirstElevation As Double
        Dim SecondStation As Double
        Dim SecondElevation As Double
        Dim PVIStation As Double
        Dim PviElevation As Double


        ' numb counts finished-ground profiles on the source, and SourceFGProfile keeps the last
        ' one found. The next loop does the same for the destination.
        numb = 0
        For Each SourceProf In SourceAlign.Profiles
            If SourceProf.Type = AeccProfileType.aeccFinishedGround Then
                numb = numb + 1
                SourceFGProfile = SourceProf
            End If
        Next

        NumbTarget = 0
        For Each SourceProf In DestinationAlign.Profiles
            If SourceProf.Type = AeccProfileType.aeccFinishedGround Then
                NumbTarget = NumbTarget + 1
                TargetFG = SourceProf
            End If
        Next

        ' No source profile means a silent return. More than one source profile, a missing target
        ' profile when one is required, or more than one target profile each show a message and
        ' copy nothing.
        If numb < 1 Then
            Exit Sub

        ElseIf numb > 1 Then
            MsgBox("Alignment " & SourceAlign.Name & " has more than one finished ground profile. Unable to copy profiles")

        ElseIf NumbTarget < 1 And MustExist = True Then
            MsgBox("Destination alignment " & DestinationAlign.Name & " does not have an finished ground alignment that we can update. Unable to copy profiles")

        ElseIf NumbTarget > 1 Then
            MsgBox("Alignment " & DestinationAlign.Name & " has more than one finished ground profile. Unable to copy profiles")

        Else
            ' Reached with exactly one source profile and either one target profile, or none while
            ' MustExist is False. In that case a profile named after the destination alignment is
            ' created with the source's style.
            If NumbTarget < 1 And MustExist = False Then
                TargetFG = DestinationAlign.Profiles.Add(DestinationAlign.Name, AeccProfileType.aeccFinishedGround, SourceFGProfile.StyleName)
            End If

            'Copy the entities

            NumbSourceE = SourceFGProfile.Entities.Count
            Cnt = 0
            currentEntityID = SourceFGProfile.Entities.FirstEntity

            'Copy Tangents to make sure that the target has proper room for the curves

            Do While Cnt < NumbSourceE

                Select Case SourceFGProfile.Entities.EntityAtId(currentEntityID).Type
                    Case AeccProfileEntityType.aeccProfileEntityTangent
                        Dim SourceT As aeccProfileTangent = SourceFGProfile.Entities.EntityAtId(currentEntityID)
                        FirstStation = SourceT.StartStation + StationOffsetAmount
                        FirstElevation = SourceT.StartElevation
                        ' A PVI is added at the shifted point only if the target has none there
                        ' and the source has a PVI at the unshifted point, so tangent ends that
                        ' are not source PVIs are skipped. For example, a start at station 50 and
                        ' elevation 102.5 with offset 1200 checks the target at 1250 and the
                        ' source at 50.
                        If CheckIfPVIExists(TargetFG.PVIs, FirstStation, FirstElevation) = False And CheckIfPVIExists(SourceFGProfile.PVIs, SourceT.StartStation, SourceT.StartElevation) = True Then
                            TargetFG.PVIs.Add(FirstStation, FirstElevation)
                        End If

                        SecondStation = SourceT.EndStation + StationOffsetAmount
                        SecondElevation = SourceT.EndElevation
                        'Check if a PVI already exists at the end of entity.
                        If CheckIfPVIExists(TargetFG.PVIs, SecondStation, SecondElevation) = False And CheckIfPVIExists(SourceFGProfile.PVIs, SourceT.EndStation, SourceT.EndElevation) = True Then
                            TargetFG.PVIs.Add(SecondStation, SecondElevation)
                        End If

                End Select

                Cnt = Cnt + 1
                currentEntityID = SourceFGProfile.Entities.EntityAtId(currentEntityID).EntityAfter
            Loop

            'Copy curves and add as PVIs

            Cnt = 0
            ' The second pass starts at LastEntity and steps through EntityBefore, again Count
            ' times.
            currentEntityID = SourceFGProfile.Entities.LastEntity

            Do While Cnt < NumbSourceE

                Select Case SourceFGProfile.Entities.EntityAtId(currentEntityID).Type

                    Case AeccProfileEntityType.aeccProfileEntityCurveAsymmetricParabola
                        Dim sourceCurve As AeccProfileCurveAsymmetric = SourceFGProfile.Entities.EntityAtId(currentEntityID)



                    Case AeccProfileEntityType.aeccProfileEntityCurveCircular
                        Dim sourceCurve As aeccProfileCurveCircular = SourceFGProfile.Entities.EntityAtId(currentEntityID)

                        ' Create the PVI for the start of the curve
                        FirstStation = sourceCurve.StartStation + StationOffsetAmount
                        FirstElevation = sourceCurve.StartElevation
                        ' Circular curves add the curve PVI without any existence check.
                        If CheckIfPVIExists(TargetFG.PVIs, FirstStation, FirstElevation) = False And CheckIfPVIExists(SourceFGProfile.PVIs, sourceCurve.StartStation, sourceCurve.StartElevation) = True Then
                            TargetFG.PVIs.Add(FirstStation, FirstElevation)
                        End If

                        ' Create the PVI for the end of the curve
                        SecondStation = sourceCurve.EndStation + StationOffsetAmount
                        SecondElevation = sourceCurve.EndElevation
                        If CheckIfPVIExists(TargetFG.PVIs, SecondStation, SecondElevation) = False And CheckIfPVIExists(SourceFGProfile.PVIs, sourceCurve.EndStation, sourceCurve.EndElevation) = True Then
                            TargetFG.PVIs.Add(SecondStation, SecondElevation)
                        End If

                        ' The curve PVI is placed at the shifted PVI station and carries the
                        ' source radius as its arc parameter.
                        PVIStation = sourceCurve.PVIStation + StationOffsetAmount
                        PviElevation = sourceCurve.PVIElevation

                        TargetFG.PVIs.Add(PVIStation, PviElevation, AeccProfilePVICurveType.aeccProfileArc, sourceCurve.Radius)

                    Case AeccProfileEntityType.aeccProfileEntityCurveSymmetricParabola
                        Dim sourceCurve As AeccProfileCurveParabolic = SourceFGProfile.Entities.EntityAtId(currentEntityID)


                        ' Make sure the PVI exists at the start of the curve.
                        FirstStation = sourceCurve.StartStation + StationOffsetAmount
                        FirstElevation = sourceCurve.StartElevation
                        If CheckIfPVIExists(TargetFG.PVIs, FirstStation, FirstElevation) = False And CheckIfPVIExists(SourceFGProfile.PVIs, sourceCurve.StartStation, sourceCurve.StartElevation) = True Then
                            TargetFG.PVIs.Add(FirstStation, FirstElevation)
                        End If

                        ' Make sure the PVI exists at the end of the curve
                        SecondStation = sourceCurve.EndStation + StationOffsetAmount
                        SecondElevation = sourceCurve.EndElevation
                        If CheckIfPVIExists(TargetFG.PVIs, SecondStation, SecondElevation) = False And CheckIfPVIExists(SourceFGProfile.PVIs, sourceCurve.EndStation, sourceCurve.EndElevation) = True Then
                            TargetFG.PVIs.Add(SecondStation, SecondElevation)
                        End If

                        ' Now create or recreate it at the center curve
                        PVIStation = sourceCurve.PVIStation + StationOffsetAmount
                        PviElevation = sourceCurve.PVIElevation

                        ' Any plain PVI already at the curve's PVI point is removed first, so the
                        ' added one can carry the parabola length.
                        If CheckIfPVIExists(TargetFG.PVIs, PVIStation, PviElevation) = True Then
                            TargetFG.PVIs.RemoveAt(PVIStation, PviElevation)
                        End If

                        TargetFG.PVIs.Add(PVIStation, PviElevation, AeccProfilePVICurveType.aeccParabola, sourceCurve.Length)

                End Select
                Cnt = Cnt + 1
                currentEntityID = SourceFGProfile.Entities.EntityAtId(currentEntityID).EntityBefore
            Loop

        End If


    End Sub

    ''' <summary>
    ''' An empty collection returns False without a lookup. Otherwise the PVI that ItemAt returns
    ''' for the point counts only if both its station and its elevation equal the inputs exactly, so
    ''' any difference at all counts as absent.
    ''' </summary>
    Private Function CheckIfPVIExists(PVIs As AeccProfilePVIs, Station As Double, Elevation As Double) As Boolean

        Dim vvv As AeccProfilePVI

        If PVIs.Count = 0 Then Return False

        vvv = PVIs.ItemAt(Station, Elevation)

        If vvv.Elevation = Elevation And vvv.Station = Station Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
