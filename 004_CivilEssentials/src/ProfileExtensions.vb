' Extension methods on a profile that answer two questions: which profile views draw it, and which
' key stations lie along it. GetProfileViewsShowingMe goes through the views of the profile's
' parent alignment and keeps those whose graph overrides name this profile with Draw set.
' GetProfileStations walks the profile's entity chain from first to last through EntityAfter. It
' records Start, End and each tangent joint itself, and hands curve entities to one of three
' private helpers. Each helper appends the curve's PVI, its high or low point and the label of its
' joint with the following entity to the caller's list. Objects are opened through
' ObjectId.GetObject, which works on the database's top transaction, so callers must have one
' started.
Imports System.Runtime.CompilerServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
''' <summary>
''' Extension methods in Visual Basic must live in a Module, so callers can write
''' prof.GetProfileStations() once the module is in scope.
''' </summary>
Module ProfileExtensions
    ''' <summary>
    ''' Views are returned in the order the alignment lists them. A view is added once per matching
    ''' override, so a view that lists this profile twice appears twice. An alignment with no views
    ''' yields an empty list.
    ''' </summary>
    <Extension()>
    Public Function GetProfileViewsShowingMe(prof As Profile) As List(Of ProfileView)
        Dim ProfileViewsShowingMe As New List(Of ProfileView)
        ' The profile does not hold its views itself, so they are reached through its alignment,
        ' which supplies the profile view ids.
        Dim curAlign As Alignment = CType(prof.AlignmentId.GetObject(OpenMode.ForRead), Alignment)
        For Each pviewid As ObjectId In curAlign.GetProfileViewIds()
            Dim pviewItem As ProfileView = TryCast(pviewid.GetObject(OpenMode.ForRead), ProfileView)
            ' An override counts only if it names this profile and has Draw set, so a profile that
            ' a view lists but hides is skipped.
            For Each prfOverride In pviewItem.GraphOverrides
                If prof.ObjectId = prfOverride.ProfileId And prfOverride.Draw = True Then
                    ProfileViewsShowingMe.Add(pviewItem)
                End If
            Next
        Next
        Return ProfileViewsShowingMe
    End Function

    ''' <summary>
    ''' Gets the locations of all the start, end, PI points, etc, with list of the station and its description
    ''' </summary>
    <Extension()>
    Public Function GetProfileStations(prof As Profile) As List(Of Tuple(Of Double, String))
        ' Entries are added in walk order, not station order. A curve's PVI and its high or low
        ' point are added after any Start or End for that entity, so callers that need sorted
        ' stations must sort. Each tuple pairs a station with one of the labels Start, End,
        ' GradeBreak, TanCurve, PVI, LowPoint, HighPoint, CurveTan, CompCurve or RevCurve.
        Dim ProfilePointTypes As New List(Of Tuple(Of Double, String))
        Dim lastEnt = prof.Entities.LastEntity
        ' FirstEntity and LastEntity are entity ids, not entities. The first entity is fetched
        ' with EntityAtId, and each pass compares EntityId against those same ids.
        Dim currentEnt As ProfileEntity = prof.Entities.EntityAtId(prof.Entities.FirstEntity)
        ' nextEnt carries the hand-off between passes: it is set inside the Try and becomes
        ' currentEnt at the bottom of the loop.
        Dim nextEnt As ProfileEntity = Nothing

        ' Each pass records the points owned by currentEnt, plus the joint with the entity after
        ' it. The loop stops when nextEnt is Nothing, which the last entity sets.
        While currentEnt IsNot Nothing
            ' The whole pass is wrapped, and a caught exception is discarded. Points added before
            ' the throw stay in the list, and the rest of that pass is skipped.
            Try
                ' The first entity gets Start before its own points. The last entity gets End
                ' before its own PVI and high or low point, so End is not always the final station
                ' in the list.
                If currentEnt.EntityId = prof.Entities.FirstEntity Then
                    ProfilePointTypes.Add(New Tuple(Of Double, String)(currentEnt.StartStation, "Start"))
                End If
                ' For a profile with a single entity both checks pass: Start and End are added at
                ' its two ends before any curve points, and nextEnt becomes Nothing.
                If currentEnt.EntityId = prof.Entities.LastEntity Then
                    ProfilePointTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "End"))
                    nextEnt = Nothing
                Else
                    ' EntityAfter gives the id of the following entity. The object fetched here is
                    ' what the joint label below is chosen from.
                    nextEnt = prof.Entities.EntityAtId(currentEnt.EntityAfter)
                End If

                ' Each transition is recorded once, by the entity on its left. The last entity has
                ' no next entity and adds no joint label.
                Select Case currentEnt.EntityType
                    ' A tangent has no PVI or high or low point of its own, so it contributes only
                    ' the label of the joint on its right.
                    Case ProfileEntityType.Tangent
                        If nextEnt IsNot Nothing Then
                            Select Case nextEnt.EntityType
                                ' Two adjoining tangents meet at a grade break with no curve
                                ' between them.
                                Case ProfileEntityType.Tangent
                                    ' Example: tangent A ends at station 250 and tangent B starts
                                    ' there. One GradeBreak at 250 is added while A is processed,
                                    ' and none is added for B's start.
                                    ProfilePointTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "GradeBreak"))
                                Case ProfileEntityType.Circular, ProfileEntityType.ParabolaSymmetric, ProfileEntityType.ParabolaAsymmetric
                                    ' TanCurve marks a tangent handing over to any of the three
                                    ' curve kinds. The reverse joint, a curve followed by a
                                    ' tangent, gets CurveTan from the helpers.
                                    ProfilePointTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "TanCurve"))
                            End Select
                        End If

                    ' Each curve kind has its own helper because PVIStation, CurveType and
                    ' HighLowPointStation are read after casting to the concrete entity type.
                    Case ProfileEntityType.Circular
                        ProcessCircularCurve(ProfilePointTypes, currentEnt, nextEnt)

                    Case ProfileEntityType.ParabolaSymmetric
                        ProcessParabolaSymmetric(ProfilePointTypes, currentEnt, nextEnt)

                    Case ProfileEntityType.ParabolaAsymmetric
                        ProcessParabolaAsymmetric(ProfilePointTypes, currentEnt, nextEnt)
                End Select
            Catch ex As Exception

            End Try
            currentEnt = nextEnt
        End While

        Return ProfilePointTypes
    End Function

    ''' <summary>
    ''' The caller reaches this only for Circular entities, so the TryCast always succeeds.
    ''' </summary>
    Private Sub ProcessCircularCurve(profPtTypes As List(Of Tuple(Of Double, String)), currentEnt As ProfileEntity, nextEnt As ProfileEntity)
        Dim objPV As Autodesk.Civil.DatabaseServices.ProfileCircular = TryCast(currentEnt, Autodesk.Civil.DatabaseServices.ProfileCircular)
        ' The PVI is recorded first, so it is kept even if reading the high or low point fails.
        profPtTypes.Add(New Tuple(Of Double, String)(objPV.PVIStation, "PVI"))
        ' A sag curve bottoms out and a crest curve peaks, so the one HighLowPointStation value is
        ' labelled according to CurveType.
        Select Case objPV.CurveType
            Case VerticalCurveType.Sag
                ' A failure here only drops the LowPoint entry.
                Try
                    profPtTypes.Add(New Tuple(Of Double, String)(objPV.HighLowPointStation, "LowPoint"))
                Catch

                End Try
            Case VerticalCurveType.Crest
                Try
                    ' As in the sag case, a throw drops only this entry, and the joint below is
                    ' still labelled.
                    profPtTypes.Add(New Tuple(Of Double, String)(objPV.HighLowPointStation, "HighPoint"))
                Catch

                End Try
        End Select
        ' The last entity has no joint to classify.
        If nextEnt Is Nothing Then
        Else
            ' The joint label always uses this curve's EndStation, the station it shares with the
            ' next entity. A next entity whose type matches none of the cases adds no label.
            Select Case nextEnt.EntityType
                Case ProfileEntityType.Tangent
                    profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CurveTan"))
                Case ProfileEntityType.Circular
                    ' This TryCast succeeds because EntityType was matched as Circular. The same
                    ' holds for the two parabola casts below.
                    Dim nextEntPC As Autodesk.Civil.DatabaseServices.ProfileCircular = TryCast(nextEnt, Autodesk.Civil.DatabaseServices.ProfileCircular)
                    ' Curves of the same kind, crest with crest or sag with sag, make a compound
                    ' curve. Any other pairing is labelled a reverse curve.
                    If objPV.CurveType = VerticalCurveType.Crest And nextEntPC.CurveType = VerticalCurveType.Crest _
                        Or objPV.CurveType = VerticalCurveType.Sag And nextEntPC.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If
                ' Visual Basic's And binds tighter than Or, so each test reads as (crest and
                ' crest) or (sag and sag). Example: a crest curve followed by a sag asymmetric
                ' parabola fails both pairs and gives RevCurve.
                Case ProfileEntityType.ParabolaAsymmetric
                    Dim nextEntASP As Autodesk.Civil.DatabaseServices.ProfileParabolaAsymmetric = TryCast(nextEnt, Autodesk.Civil.DatabaseServices.ProfileParabolaAsymmetric)
                    If objPV.CurveType = VerticalCurveType.Crest And nextEntASP.CurveType = VerticalCurveType.Crest _
                        Or objPV.CurveType = VerticalCurveType.Sag And nextEntASP.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If
                Case ProfileEntityType.ParabolaSymmetric
                    Dim nextEntSP As Autodesk.Civil.DatabaseServices.ProfileParabolaSymmetric = TryCast(nextEnt, Autodesk.Civil.DatabaseServices.ProfileParabolaSymmetric)
                    If objPV.CurveType = VerticalCurveType.Crest And nextEntSP.CurveType = VerticalCurveType.Crest _
                        Or objPV.CurveType = VerticalCurveType.Sag And nextEntSP.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Same rules as ProcessCircularCurve, for symmetric parabolas. The caller reaches this only
    ''' for ParabolaSymmetric entities.
    ''' </summary>
    Private Sub ProcessParabolaSymmetric(profPtTypes As List(Of Tuple(Of Double, String)), currentEnt As ProfileEntity, nextEnt As ProfileEntity)
        ' This mirrors ProcessCircularCurve, with only the cast target different. A change to the
        ' labelling rules has to be made in all three helpers, or joints will be labelled
        ' differently depending on the left-hand curve's kind.
        Dim objPV As Autodesk.Civil.DatabaseServices.ProfileParabolaSymmetric = TryCast(currentEnt, Autodesk.Civil.DatabaseServices.ProfileParabolaSymmetric)
        profPtTypes.Add(New Tuple(Of Double, String)(objPV.PVIStation, "PVI"))
        Select Case objPV.CurveType
            Case VerticalCurveType.Sag
                ' Only the high or low point read is guarded. A throw leaves the PVI already
                ' added, and the joint below is still labelled.
                Try
                    profPtTypes.Add(New Tuple(Of Double, String)(objPV.HighLowPointStation, "LowPoint"))
                Catch

                End Try
            Case VerticalCurveType.Crest
                Try
                    profPtTypes.Add(New Tuple(Of Double, String)(objPV.HighLowPointStation, "HighPoint"))
                Catch

                End Try
        End Select
        ' A symmetric parabola that is the last entity contributes only its PVI and its high or
        ' low point.
        If nextEnt Is Nothing Then
        Else
            Select Case nextEnt.EntityType
                Case ProfileEntityType.Tangent
                    profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CurveTan"))
                Case ProfileEntityType.Circular
                    Dim nextEntPC As Autodesk.Civil.DatabaseServices.ProfileCircular = TryCast(nextEnt, Autodesk.Civil.DatabaseServices.ProfileCircular)
                    ' Same curve types give CompCurve; otherwise RevCurve.
                    If objPV.CurveType = VerticalCurveType.Crest And nextEntPC.CurveType = VerticalCurveType.Crest _
                        Or objPV.CurveType = VerticalCurveType.Sag And nextEntPC.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If
                Case ProfileEntityType.ParabolaAsymmetric
                    Dim nextEntASP As Autodesk.Civil.DatabaseServices.ProfileParabolaAsymmetric = TryCast(nextEnt, Autodesk.Civil.DatabaseServices.ProfileParabolaAsymmetric)
                    If objPV.CurveType = VerticalCurveType.Crest And nextEntASP.CurveType = VerticalCurveType.Crest _
                        Or objPV.CurveType = VerticalCurveType.Sag And nextEntASP.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If
                ' Example: a sag parabola followed by another sag symmetric parabola gives
                ' CompCurve at this parabola's EndStation.
                Case ProfileEntityType.ParabolaSymmetric
                    Dim nextEntSP As Autodesk.Civil.DatabaseServices.ProfileParabolaSymmetric = TryCast(nextEnt, Autodesk.Civil.DatabaseServices.ProfileParabolaSymmetric)
                    If objPV.CurveType = VerticalCurveType.Crest And nextEntSP.CurveType = VerticalCurveType.Crest _
                        Or objPV.CurveType = VerticalCurveType.Sag And nextEntSP.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Same rules as ProcessCircularCurve, for asymmetric parabolas. The caller reaches this only
    ''' for ParabolaAsymmetric entities.
    ''' </summary>
    Private Sub ProcessParabolaAsymmetric(profPtTypes As List(Of Tuple(Of Double, String)), currentEnt As ProfileEntity, nextEnt As ProfileEntity)
        ' After the cast to the asymmetric type, the same PVI, high or low point and joint rules
        ' apply as in the other two helpers.
        Dim objPV As Autodesk.Civil.DatabaseServices.ProfileParabolaAsymmetric = TryCast(currentEnt, Autodesk.Civil.DatabaseServices.ProfileParabolaAsymmetric)
        profPtTypes.Add(New Tuple(Of Double, String)(objPV.PVIStation, "PVI"))
        Select Case objPV.CurveType
            Case VerticalCurveType.Sag
                Try
                    profPtTypes.Add(New Tuple(Of Double, String)(objPV.HighLowPointStation, "LowPoint"))
                Catch

                End Try
            Case VerticalCurveType.Crest
                Try
                    profPtTypes.Add(New Tuple(Of Double, String)(objPV.HighLowPointStation, "HighPoint"))
                Catch

                End Try
        End Select
        ' Only the joint with the following entity is labelled here. The joint with the previous
        ' entity was labelled when that entity was processed.
        If nextEnt Is Nothing Then
        Else
            Select Case nextEnt.EntityType
                Case ProfileEntityType.Tangent
                    profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CurveTan"))
                Case ProfileEntityType.Circular
                    Dim nextEntPC As Autodesk.Civil.DatabaseServices.ProfileCircular = TryCast(nextEnt, Autodesk.Civil.DatabaseServices.ProfileCircular)
                    ' Same curve types give CompCurve; otherwise RevCurve.
                    If objPV.CurveType = VerticalCurveType.Crest And nextEntPC.CurveType = VerticalCurveType.Crest _
                        Or objPV.CurveType = VerticalCurveType.Sag And nextEntPC.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If
                Case ProfileEntityType.ParabolaAsymmetric
                    Dim nextEntASP As Autodesk.Civil.DatabaseServices.ProfileParabolaAsymmetric = TryCast(nextEnt, Autodesk.Civil.DatabaseServices.ProfileParabolaAsymmetric)
                    If objPV.CurveType = VerticalCurveType.Crest And nextEntASP.CurveType = VerticalCurveType.Crest _
                        Or objPV.CurveType = VerticalCurveType.Sag And nextEntASP.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If
                Case ProfileEntityType.ParabolaSymmetric
                    Dim nextEntSP As Autodesk.Civil.DatabaseServices.ProfileParabolaSymmetric = TryCast(nextEnt, Autodesk.Civil.DatabaseServices.ProfileParabolaSymmetric)
                    ' Example: a crest asymmetric parabola followed by a sag symmetric parabola
                    ' matches neither pair and gives RevCurve.
                    If objPV.CurveType = VerticalCurveType.Crest And nextEntSP.CurveType = VerticalCurveType.Crest _
                        Or objPV.CurveType = VerticalCurveType.Sag And nextEntSP.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If
            End Select
        End If
    End Sub
End Module
