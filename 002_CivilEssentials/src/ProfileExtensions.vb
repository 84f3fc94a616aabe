' Extension functions read a Civil 3D profile's display and vertical geometry.
' GetProfileViewsShowingMe opens the profile's alignment and keeps the views whose graph overrides
' draw this profile. GetProfileStations walks the profile's entities from first to last through
' EntityAfter links. It labels key stations: start, end, grade breaks, tangent-curve junctions,
' PVIs, high or low points, and compound or reversing curve joins. Curve entities go to one of
' three Process subs that follow the same steps and append to the same list. Objects are opened
' with ObjectId.GetObject, so callers need an open transaction.
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices

Friend Module ProfileExtensions
    <Runtime.CompilerServices.Extension()>
    Public Function GetProfileViewsShowingMe(prof As Profile) As List(Of ProfileView)
        Dim pViews As New List(Of ProfileView)

        ' Objects are opened for read only; nothing here changes the drawing.
        Dim aln As Alignment = prof.AlignmentId.GetObject(OpenMode.ForRead)
        For Each pViewId As ObjectId In aln.GetProfileViewIds
            Dim pv As ProfileView = TryCast(pViewId.GetObject(OpenMode.ForRead), ProfileView)
            For Each po As ProfileOverride In pv.GraphOverrides
                ' ObjectId equality identifies the profile. An override with Draw False means the
                ' view holds the profile without drawing it, so it does not add the view.
                If prof.ObjectId = po.ProfileId And po.Draw = True Then
                    pViews.Add(pv)
                End If
            Next
        Next
        Return pViews
    End Function
    <Runtime.CompilerServices.Extension()>
    Function GetProfileStations(prof As Profile) As List(Of Tuple(Of Double, String))
        Dim midStations As New List(Of Tuple(Of Double, String))

        Dim endStation As UInteger = prof.Entities.LastEntity
        ' The walk starts at FirstEntity, and each step follows EntityAfter, so entities are
        ' visited in chain order.
        Dim currentEnt As ProfileEntity = prof.Entities.EntityAtId(prof.Entities.FirstEntity)
        Dim nextEnt As ProfileEntity = Nothing

        While currentEnt IsNot Nothing

            ' Exceptions raised while labelling an entity are caught below so the walk can
            ' continue. nextEnt is set before the Select Case, so a failure inside a handler still
            ' advances.
            Try
                ' The first entity is tested first. A one-entity profile gets both Start and End.
                If currentEnt.EntityId = prof.Entities.FirstEntity Then
                    midStations.Add(New Tuple(Of Double, String)(currentEnt.StartStation, "Start"))
                End If
                If currentEnt.EntityId = prof.Entities.LastEntity Then
                    midStations.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "End"))
                    ' Clearing nextEnt ends the loop after this entity and tells the handlers
                    ' there is no following junction to label.
                    nextEnt = Nothing
                Else
                    nextEnt = prof.Entities.EntityAtId(currentEnt.EntityAfter)
                End If

                Select Case currentEnt.EntityType
                    ' Vertical points add no labels of their own.
                    Case ProfileEntityType.VerticalPoint

                    ' A tangent labels only its end junction: TanCurve before any curve kind,
                    ' GradeBreak before another tangent. Before a vertical point, or at the
                    ' profile end, it adds nothing.
                    Case ProfileEntityType.FixedTangent
                        If Not nextEnt Is Nothing Then
                            Select Case nextEnt.EntityType
                                Case ProfileEntityType.CircularArc, ProfileEntityType.ParabolaSymmetric, ProfileEntityType.ParabolaAsymmetric
                                    midStations.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "TanCurve"))
                                Case ProfileEntityType.FixedTangent
                                    midStations.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "GradeBreak"))
                            End Select
                        End If
                    Case ProfileEntityType.CircularArc
                        ProcessCircularCurve(midStations, currentEnt, nextEnt)

                    Case ProfileEntityType.ParabolaSymmetric
                        ProcessParabolaSymmetric(midStations, currentEnt, nextEnt)

                    Case ProfileEntityType.ParabolaAsymmetric
                        ProcessParabolaAsymmetric(midStations, currentEnt, nextEnt)
                End Select


            Catch ex As Exception

            End Try

            ' After the last entity nextEnt is Nothing, which ends the While.
            currentEnt = nextEnt
        End While
        Return midStations
    End Function

    ''' <summary>
    ''' Appends the curve's PVI, then its high or low point, then a label for its end junction. A
    ''' nextEnt of Nothing (the last entity) skips the junction label.
    ''' </summary>
    Private Sub ProcessCircularCurve(profPtTypes As List(Of Tuple(Of Double, String)), currentEnt As ProfileEntity, nextEnt As ProfileEntity)

        ' The caller dispatches here only when EntityType is CircularArc, which the TryCast relies
        ' on.
        Dim pCircCurve As ProfileCircular = TryCast(currentEnt, ProfileCircular)
        profPtTypes.Add(New Tuple(Of Double, String)(pCircCurve.PVIStation, "PVI"))

        Select Case pCircCurve.CurveType
            Case VerticalCurveType.Crest
                ' If reading HighLowPointStation throws, the high point is left out and the
                ' junction label below is still added.
                Try
                    profPtTypes.Add(New Tuple(Of Double, String)(pCircCurve.HighLowPointStation, "HighPoint"))
                Catch
                    'do nothing
                End Try
            Case VerticalCurveType.Sag
                Try
                    profPtTypes.Add(New Tuple(Of Double, String)(pCircCurve.HighLowPointStation, "LowPoint"))
                Catch
                    'do nothing
                End Try
        End Select
        If Not nextEnt Is Nothing Then
            Select Case nextEnt.EntityType
                Case ProfileEntityType.CircularArc
                    Dim nextCurve As ProfileCircular = TryCast(nextEnt, ProfileCircular)
                    ' And binds tighter than Or, so this reads (crest and crest) or (sag and sag).
                    ' Matching curve types give CompCurve; any other pairing gives RevCurve.
                    If pCircCurve.CurveType = VerticalCurveType.Crest And nextCurve.CurveType = VerticalCurveType.Crest Or pCircCurve.CurveType = VerticalCurveType.Sag And nextCurve.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If
                Case ProfileEntityType.ParabolaAsymmetric
                    Dim nextCurve As ProfileParabolaAsymmetric = TryCast(nextEnt, ProfileParabolaAsymmetric)
                    If pCircCurve.CurveType = VerticalCurveType.Crest And nextCurve.CurveType = VerticalCurveType.Crest Or pCircCurve.CurveType = VerticalCurveType.Sag And nextCurve.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If

                Case ProfileEntityType.ParabolaSymmetric
                    Dim nextCurve As ProfileParabolaSymmetric = TryCast(nextEnt, ProfileParabolaSymmetric)
                    If pCircCurve.CurveType = VerticalCurveType.Crest And nextCurve.CurveType = VerticalCurveType.Crest Or pCircCurve.CurveType = VerticalCurveType.Sag And nextCurve.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If
                ' A curve followed by a tangent labels its end CurveTan, the counterpart of
                ' TanCurve from the tangent side. A following vertical point adds nothing.
                Case ProfileEntityType.FixedTangent
                    profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CurveTan"))
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Same steps as ProcessCircularCurve, for a symmetric parabola. The junction label depends
    ''' only on the two curve types, not on whether the next curve is circular or parabolic.
    ''' </summary>
    Private Sub ProcessParabolaSymmetric(profPtTypes As List(Of Tuple(Of Double, String)), currentEnt As ProfileEntity, nextEnt As ProfileEntity)
        Dim pParSymCurve As ProfileParabolaSymmetric = TryCast(currentEnt, ProfileParabolaSymmetric)
        profPtTypes.Add(New Tuple(Of Double, String)(pParSymCurve.PVIStation, "PVI"))
        Select Case pParSymCurve.CurveType
            Case VerticalCurveType.Crest
                Try
                    profPtTypes.Add(New Tuple(Of Double, String)(pParSymCurve.HighLowPointStation, "HighPoint"))
                Catch
                    'do nothing
                End Try
            Case VerticalCurveType.Sag
                ' Same as the crest branch: a throwing HighLowPointStation just omits LowPoint.
                Try
                    profPtTypes.Add(New Tuple(Of Double, String)(pParSymCurve.HighLowPointStation, "LowPoint"))
                Catch
                    'do nothing
                End Try
        End Select
        If Not nextEnt Is Nothing Then
            Select Case nextEnt.EntityType
                Case ProfileEntityType.CircularArc
                    Dim nextCurve As ProfileCircular = TryCast(nextEnt, ProfileCircular)
                    If pParSymCurve.CurveType = VerticalCurveType.Crest And nextCurve.CurveType = VerticalCurveType.Crest Or pParSymCurve.CurveType = VerticalCurveType.Sag And nextCurve.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If

                Case ProfileEntityType.ParabolaAsymmetric
                    Dim nextCurve As ProfileParabolaAsymmetric = TryCast(nextEnt, ProfileParabolaAsymmetric)
                    If pParSymCurve.CurveType = VerticalCurveType.Crest And nextCurve.CurveType = VerticalCurveType.Crest Or pParSymCurve.CurveType = VerticalCurveType.Sag And nextCurve.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If

                Case ProfileEntityType.ParabolaSymmetric
                    Dim nextCurve As ProfileParabolaSymmetric = TryCast(nextEnt, ProfileParabolaSymmetric)
                    If pParSymCurve.CurveType = VerticalCurveType.Crest And nextCurve.CurveType = VerticalCurveType.Crest Or pParSymCurve.CurveType = VerticalCurveType.Sag And nextCurve.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If
                Case ProfileEntityType.FixedTangent
                    profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CurveTan"))
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Same steps again, for an asymmetric parabola, with currentEnt cast to
    ''' ProfileParabolaAsymmetric.
    ''' </summary>
    Private Sub ProcessParabolaAsymmetric(profPtTypes As List(Of Tuple(Of Double, String)), currentEnt As ProfileEntity, nextEnt As ProfileEntity)
        Dim pParSymCurve As ProfileParabolaAsymmetric = TryCast(currentEnt, ProfileParabolaAsymmetric)
        profPtTypes.Add(New Tuple(Of Double, String)(pParSymCurve.PVIStation, "PVI"))
        Select Case pParSymCurve.CurveType
            Case VerticalCurveType.Crest
                Try
                    profPtTypes.Add(New Tuple(Of Double, String)(pParSymCurve.HighLowPointStation, "HighPoint"))
                Catch
                    'do nothing
                End Try
            Case VerticalCurveType.Sag
                Try
                    profPtTypes.Add(New Tuple(Of Double, String)(pParSymCurve.HighLowPointStation, "LowPoint"))
                Catch
                    'do nothing
                End Try
        End Select
        ' Junction rules match the other two subs: matching crest or sag types give CompCurve,
        ' differing types give RevCurve, and a tangent gives CurveTan.
        If Not nextEnt Is Nothing Then
            Select Case nextEnt.EntityType
                Case ProfileEntityType.CircularArc
                    Dim nextCurve As ProfileCircular = TryCast(nextEnt, ProfileCircular)
                    If pParSymCurve.CurveType = VerticalCurveType.Crest And nextCurve.CurveType = VerticalCurveType.Crest Or pParSymCurve.CurveType = VerticalCurveType.Sag And nextCurve.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If

                Case ProfileEntityType.ParabolaAsymmetric
                    Dim nextCurve As ProfileParabolaAsymmetric = TryCast(nextEnt, ProfileParabolaAsymmetric)
                    If pParSymCurve.CurveType = VerticalCurveType.Crest And nextCurve.CurveType = VerticalCurveType.Crest Or pParSymCurve.CurveType = VerticalCurveType.Sag And nextCurve.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If

                Case ProfileEntityType.ParabolaSymmetric
                    Dim nextCurve As ProfileParabolaSymmetric = TryCast(nextEnt, ProfileParabolaSymmetric)
                    If pParSymCurve.CurveType = VerticalCurveType.Crest And nextCurve.CurveType = VerticalCurveType.Crest Or pParSymCurve.CurveType = VerticalCurveType.Sag And nextCurve.CurveType = VerticalCurveType.Sag Then
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CompCurve"))
                    Else
                        profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "RevCurve"))
                    End If
                Case ProfileEntityType.FixedTangent
                    profPtTypes.Add(New Tuple(Of Double, String)(currentEnt.EndStation, "CurveTan"))
            End Select
        End If

    End Sub
End Module
