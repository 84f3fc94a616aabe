Partial Public Class frmLotLineDesignerOld
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks the points from road to rear in a fixed order. Each point that is switched on gets
    ''' elevation = previous point's elevation + offset * grade / 100. Points that are switched off
    ''' are skipped and keep their old text. Each offset is the run from the previous point that is
    ''' switched on, not from the road.
    ''' </summary>
    Private Sub RecalculateElevationsFromGrades()
        ' Keeps the caller's InProcess value and puts it back at the end instead of clearing it,
        ' so a nested call does not reopen the guard early.
        Dim testcode As Boolean = InProcess
        InProcess = True
        Dim roadelevation, gutterelevationval, topofcurbelevationval, frontpropertyelevationval, frontofhouseelevationval, backofhouseelevationval, swaleelevationval, rearpropertyelevationval As Double
        Dim gutterdeltaval, topofcurbdeltaval, frontpropertydeltaval, frontofhousedeltaval, backofhousedeltaval, swaledeltaval, rearpropertydeltaval As Double
        Dim gutteroffsetval, topofcurboffsetval, frontpropertyoffsetval, frontofhouseoffsetval, backofhouseoffsetval, swaleoffsetval, rearpropertyoffsetval As Double
        Dim gutterdeltagrade, topofcurbdeltagrade, frontpropertydeltagrade, frontofhousedeltagrade, backofhousedeltagrade, swaledeltagrade, rearpropertydeltagrade As Double
        ' roadelevation holds the running elevation of the last point included, not just the road.
        ' The road elevation is a label and is never recalculated here.
        roadelevation = Mdbl(clroadelevation)
        If gutterinsert.Checked = True Then
            gutteroffsetval = Mdbl(gutteroffset)
            gutterdeltagrade = Mdbl(guttergrade)
            ' Example: road 100.00, gutter offset 2.0 and grade 2 give delta 0.04 and elevation
            ' 100.04. A top of curb offset of 0.5 at grade 100 then gives 100.54.
            gutterdeltaval = gutteroffsetval * (gutterdeltagrade / 100)
            gutterelevationval = roadelevation + gutterdeltaval
            roadelevation = gutterelevationval
            gutterdelta.Text = Mstr(gutterdeltaval)
            gutterelevation.Text = Mstr(gutterelevationval)
        End If
        If topofcurbinsert.Checked = True Then
            topofcurboffsetval = Mdbl(topofcurboffset)
            topofcurbdeltagrade = Mdbl(topofcurbgrade)
            topofcurbdeltaval = topofcurboffsetval * (topofcurbdeltagrade / 100)
            topofcurbelevationval = roadelevation + topofcurbdeltaval
            roadelevation = topofcurbelevationval
            topofcurbdelta.Text = Mstr(topofcurbdeltaval)
            topofcurbelevation.Text = Mstr(topofcurbelevationval)
        End If
        ' Front property has no insert checkbox, so it is always part of the chain. Its offset is
        ' a label, so it changes only through code.
        frontpropertyoffsetval = Mdbl(frontpropertyoffset)
        frontpropertydeltagrade = Mdbl(frontpropertygrade)
        frontpropertydeltaval = frontpropertyoffsetval * (frontpropertydeltagrade / 100)
        frontpropertyelevationval = roadelevation + frontpropertydeltaval
        roadelevation = frontpropertyelevationval
        frontpropertydelta.Text = Mstr(frontpropertydeltaval)
        frontpropertyelevation.Text = Mstr(frontpropertyelevationval)

        If frontofhouseinsert.Checked = True Then
            frontofhouseoffsetval = Mdbl(frontofhouseoffset)
            frontofhousedeltagrade = Mdbl(frontofhousegrade)
            frontofhousedeltaval = frontofhouseoffsetval * (frontofhousedeltagrade / 100)
            frontofhouseelevationval = roadelevation + frontofhousedeltaval
            roadelevation = frontofhouseelevationval
            frontofhousedelta.Text = Mstr(frontofhousedeltaval)
            frontofhouseelevation.Text = Mstr(frontofhouseelevationval)
        End If
        If backofhouseinsert.Checked = True Then
            backofhousedeltagrade = Mdbl(backofhousegrade)
            backofhouseoffsetval = Mdbl(backofhouseoffset)
            backofhousedeltaval = backofhouseoffsetval * (backofhousedeltagrade / 100)
            backofhouseelevationval = roadelevation + backofhousedeltaval
            roadelevation = backofhouseelevationval
            backofhousedelta.Text = Mstr(backofhousedeltaval)
            backofhouseelevation.Text = Mstr(backofhouseelevationval)
        End If
        If swaleinsert.Checked = True Then
            swaledeltagrade = Mdbl(swalegrade)
            swaleoffsetval = Mdbl(swaleoffset)
            swaledeltaval = swaleoffsetval * (swaledeltagrade / 100)
            swaleelevationval = roadelevation + swaledeltaval
            roadelevation = swaleelevationval
            swaledelta.Text = Mstr(swaledeltaval)
            swaleelevation.Text = Mstr(swaleelevationval)
        End If
        ' With the edit box checked, the rear elevation follows from its grade like the other
        ' points. Otherwise the rear elevation is held fixed and the grade is solved backwards
        ' from it.
        If rearpropertyelevationedit.Checked = True Then
            rearpropertydeltagrade = Mdbl(rearpropertygrade)
            rearpropertyoffsetval = Mdbl(rearpropertyoffset)
            rearpropertydeltaval = rearpropertyoffsetval * (rearpropertydeltagrade / 100)
            rearpropertyelevationval = roadelevation + rearpropertydeltaval
            roadelevation = rearpropertyelevationval
            rearpropertydelta.Text = Mstr(rearpropertydeltaval)
            rearpropertyelevation.Text = Mstr(rearpropertyelevationval)
        Else
            ' Example: fixed rear 101.00, previous point 100.50, offset 25 give delta 0.50 and
            ' grade 2.
            rearpropertyelevationval = Mdbl(rearpropertyelevation)
            rearpropertyoffsetval = Mdbl(rearpropertyoffset)
            rearpropertydeltaval = rearpropertyelevationval - roadelevation
            ' A zero or negative offset gives grade 0 rather than dividing by zero.
            If rearpropertyoffsetval > 0 Then
                rearpropertydeltagrade = (rearpropertydeltaval / rearpropertyoffsetval) * 100
            Else
                rearpropertydeltagrade = 0
            End If
            rearpropertydelta.Text = Mstr(rearpropertydeltaval)
            rearpropertygrade.Text = Mstr(rearpropertydeltagrade)
        End If
        ' The rear point is last, so the running elevation is no longer needed past this point.
        InProcess = testcode
    End Sub

    ''' <summary>
    ''' Turns a typed delta into a grade (delta / offset * 100), then recalculates the whole chain
    ''' from grades. The elevation Leave handlers also call this directly with Nothing arguments.
    ''' Example: delta 0.10 over offset 5 gives grade 2.
    ''' </summary>
    Private Sub clroadgutterdelta_Leave(sender As Object, e As EventArgs) Handles gutterdelta.Leave
        'if the user updates the delta, just change the grade.  
        '  currently do not recalculate certain elevations / offsets / steps and deltas/ grades
        '  that would result from a change in grade
        If InProcess = False Then
            Dim dd As Double = Mdbl(gutterdelta)
            Dim dx As Double = Mdbl(gutteroffset)
            Dim dg As Double
            ' A zero or negative offset gives grade 0. The recalculation then resets this point's
            ' delta to 0 and its elevation to the previous point's, so the typed delta is not
            ' kept.
            If (dx > 0) Then
                dg = (dd / dx)
            Else
                dg = 0
            End If
            dg = dg * 100
            guttergrade.Text = Mstr(dg)
            RecalculateElevationsFromGrades()
        End If

    End Sub
    ''' <summary>
    ''' Same rule as the gutter delta handler, using the top of curb offset.
    ''' </summary>
    Private Sub guttertopofcurbdelta_Leave(sender As Object, e As EventArgs) Handles topofcurbdelta.Leave
        'if the user updates the delta, just change the grade.  
        '  currently do not recalculate certain elevations / offsets / steps and deltas/ grades
        '  that would result from a change in grade
        If InProcess = False Then
            Dim dd As Double = Mdbl(topofcurbdelta)
            Dim dx As Double = Mdbl(topofcurboffset)
            Dim dg As Double
            If (dx > 0) Then
                dg = (dd / dx)
            Else
                dg = 0
            End If
            dg = dg * 100
            topofcurbgrade.Text = Mstr(dg)
            RecalculateElevationsFromGrades()
        End If

    End Sub
    Private Sub topofcurbfrontpropertydelta_Leave(sender As Object, e As EventArgs) Handles frontpropertydelta.Leave
        'if the user updates the delta, just change the grade.  
        '  currently do not recalculate certain elevations / offsets / steps and deltas/ grades
        '  that would result from a change in grade
        If InProcess = False Then
            Dim dd As Double = Mdbl(frontpropertydelta)
            Dim dx As Double = Mdbl(frontpropertyoffset)
            Dim dg As Double
            If (dx > 0) Then
                dg = (dd / dx)
            Else
                dg = 0
            End If
            dg = dg * 100
            frontpropertygrade.Text = Mstr(dg)
            RecalculateElevationsFromGrades()
        End If
    End Sub
    Private Sub frontpropertyfrontofhousedelta_Leave(sender As Object, e As EventArgs) Handles frontofhousedelta.Leave
        'if the user updates the delta, just change the grade.  
        '  currently do not recalculate certain elevations / offsets / steps and deltas/ grades
        '  that would result from a change in grade
        If InProcess = False Then
            Dim dd As Double = Mdbl(frontofhousedelta)
            Dim dx As Double = Mdbl(frontofhouseoffset)
            Dim dg As Double
            If (dx > 0) Then
                dg = (dd / dx)
            Else
                dg = 0
            End If
            dg = dg * 100
            frontofhousegrade.Text = Mstr(dg)
            RecalculateElevationsFromGrades()
        End If
    End Sub
    Private Sub frontofhousebackofhousedelta_Leave(sender As Object, e As EventArgs) Handles backofhousedelta.Leave
        'if the user updates the delta, just change the grade.  
        '  currently do not recalculate certain elevations / offsets / steps and deltas/ grades
        '  that would result from a change in grade
        If InProcess = False Then
            Dim dd As Double = Mdbl(backofhousedelta)
            Dim dx As Double = Mdbl(backofhouseoffset)
            Dim dg As Double
            If (dx > 0) Then
                dg = (dd / dx)
            Else
                dg = 0
            End If
            dg = dg * 100
            backofhousegrade.Text = Mstr(dg)
            RecalculateElevationsFromGrades()
        End If
    End Sub
    Private Sub backofhouseswaledelta_Leave(sender As Object, e As EventArgs) Handles swaledelta.Leave
        'if the user updates the delta, just change the grade.  
        '  currently do not recalculate certain elevations / offsets / steps and deltas/ grades
        '  that would result from a change in grade
        If InProcess = False Then
            Dim dd As Double = Mdbl(swaledelta)
            Dim dx As Double = Mdbl(swaleoffset)
            Dim dg As Double
            If (dx > 0) Then
                dg = (dd / dx)
            Else
                dg = 0
            End If
            dg = dg * 100
            swalegrade.Text = Mstr(dg)
            RecalculateElevationsFromGrades()
        End If
    End Sub
    ''' <summary>
    ''' The rear delta and grade boxes are enabled only while the rear elevation edit box is
    ''' checked. The recalculation uses this new grade only then.
    ''' </summary>
    Private Sub swalerearpropertydelta_Leave(sender As Object, e As EventArgs) Handles rearpropertydelta.Leave
        'if the user updates the delta, just change the grade.  
        '  currently do not recalculate certain elevations / offsets / steps and deltas/ grades
        '  that would result from a change in grade
        If InProcess = False Then
            Dim dd As Double = Mdbl(rearpropertydelta)
            Dim dx As Double = Mdbl(rearpropertyoffset)
            Dim dg As Double
            If (dx > 0) Then
                dg = (dd / dx)
            Else
                dg = 0
            End If
            dg = dg * 100
            rearpropertygrade.Text = Mstr(dg)
            RecalculateElevationsFromGrades()
        End If
    End Sub

    ''' <summary>
    ''' Typing a grade needs no conversion, because grades are what the recalculation reads.
    ''' </summary>
    Private Sub clroadguttergrade_Leave(sender As Object, e As EventArgs) Handles guttergrade.Leave
        'if the user updates the grade, just recalculate elevations, deltas, etc.
        '  assumes that nothing, delta amounts, steps, etc. has changed that could impact the new 
        '  grade
        If InProcess = False Then
            RecalculateElevationsFromGrades()
        End If
    End Sub
    Private Sub guttertopofcurbgrade_Leave(sender As Object, e As EventArgs) Handles topofcurbgrade.Leave
        'if the user updates the grade, just recalculate elevations, deltas, etc.
        '  assumes that nothing, delta amounts, steps, etc. has changed that could impact the new 
        '  grade
        If InProcess = False Then
            RecalculateElevationsFromGrades()
        End If
    End Sub
    Private Sub topofcurbfrontpropertygrade_Leave(sender As Object, e As EventArgs) Handles frontpropertygrade.Leave
        'if the user updates the grade, just recalculate elevations, deltas, etc.
        '  assumes that nothing, delta amounts, steps, etc. has changed that could impact the new 
        '  grade
        If InProcess = False Then
            RecalculateElevationsFromGrades()
        End If
    End Sub
    Private Sub frontpropertyfrontofhousegrade_leave(sender As Object, e As EventArgs) Handles frontofhousegrade.Leave
        'if the user updates the grade, just recalculate elevations, deltas, etc.
        '  assumes that nothing, delta amounts, steps, etc. has changed that could impact the new 
        '  grade
        If InProcess = False Then
            RecalculateElevationsFromGrades()
        End If
    End Sub
    Private Sub frontofhousebackofhousegrade_Leave(sender As Object, e As EventArgs) Handles backofhousegrade.Leave
        'if the user updates the grade, just recalculate elevations, deltas, etc.
        '  assumes that nothing, delta amounts, steps, etc. has changed that could impact the new 
        '  grade
        If InProcess = False Then
            RecalculateElevationsFromGrades()
        End If
    End Sub
    Private Sub backofhouseswalegrade_Leave(sender As Object, e As EventArgs) Handles swalegrade.Leave
        'if the user updates the grade, just recalculate elevations, deltas, etc.
        '  assumes that nothing, delta amounts, steps, etc. has changed that could impact the new 
        '  grade
        If InProcess = False Then
            RecalculateElevationsFromGrades()
        End If
    End Sub
    Private Sub swalerearpropertygrade_Leave(sender As Object, e As EventArgs) Handles rearpropertygrade.Leave
        'if the user updates the grade, just recalculate elevations, deltas, etc.
        '  assumes that nothing, delta amounts, steps, etc. has changed that could impact the new 
        '  grade
        If InProcess = False Then
            RecalculateElevationsFromGrades()
        End If
    End Sub
    ''' <summary>
    ''' Checking the edit box turns on the rear elevation, delta and grade boxes together. This
    ''' keeps all three in step with the grade branch of the recalculation.
    ''' </summary>
    Private Sub rearpropertyelevationedit_CheckedChanged(sender As Object, e As EventArgs) Handles rearpropertyelevationedit.CheckedChanged
        rearpropertyelevation.Enabled = rearpropertyelevationedit.Checked
        rearpropertydescription.Visible = rearpropertyelevationedit.Checked
        Handle_Enable_Of_Last_Delta_and_Grade()
    End Sub
    Private Sub Handle_Enable_Of_Last_Delta_and_Grade()
        'this sub enables or disables the rear property delta and grade displays based upon 
        '  the state of the rear property elevation edit checkbox
        rearpropertydelta.Enabled = rearpropertyelevationedit.Checked
        rearpropertygrade.Enabled = rearpropertyelevationedit.Checked
    End Sub
    ''' <summary>
    ''' The offset handlers do not test InProcess. Offsets must be checked before elevations are
    ''' rebuilt from them.
    ''' </summary>
    Private Sub gutteroffset_Leave(sender As Object, e As EventArgs) Handles gutteroffset.Leave
        ValidateOffsets()
        RecalculateElevationsFromGrades()
    End Sub
    Private Sub topofcurboffset_Leave(sender As Object, e As EventArgs) Handles topofcurboffset.Leave
        ValidateOffsets()
        RecalculateElevationsFromGrades()
    End Sub
    Private Sub frontofhouseoffset_Leave(sender As Object, e As EventArgs) Handles frontofhouseoffset.Leave
        ValidateOffsets()
        RecalculateElevationsFromGrades()
    End Sub
    Private Sub backofhouseoffset_Leave(sender As Object, e As EventArgs) Handles backofhouseoffset.Leave
        ValidateOffsets()
        RecalculateElevationsFromGrades()
    End Sub
    Private Sub swaleoffset_Leave(sender As Object, e As EventArgs) Handles swaleoffset.Leave
        ValidateOffsets()
        RecalculateElevationsFromGrades()
    End Sub
    ''' <summary>
    ''' The road point has no offset, delta or grade boxes, so only its description, orientation and
    ''' absolute controls are shown or hidden.
    ''' </summary>
    Private Sub clroadinsert_CheckedChanged(sender As Object, e As EventArgs) Handles clroadinsert.CheckedChanged
        clroaddescription.Visible = clroadinsert.Checked
        clroadperpendicular.Visible = clroadinsert.Checked
        clroadparallel.Visible = clroadinsert.Checked
        clroadabsolute.Visible = clroadinsert.Checked
        ' Skipped while InProcess is set, so flipping checkboxes from code does not recalculate
        ' halfway through. Offsets are derived from absolutes and checked first, because each
        ' point's offset depends on which earlier points are switched on.
        If InProcess = False Then
            RecalcOffsetsfromAbsolutes()
            ValidateOffsets()
            RecalculateElevationsFromGrades()
        End If
    End Sub
    Private Sub gutterinsert_CheckedChanged(sender As Object, e As EventArgs) Handles gutterinsert.CheckedChanged
        gutteroffset.Visible = gutterinsert.Checked
        gutterdelta.Visible = gutterinsert.Checked
        guttergrade.Visible = gutterinsert.Checked
        gutterelevation.Visible = gutterinsert.Checked
        gutterdescription.Visible = gutterinsert.Checked
        gutterparallel.Visible = gutterinsert.Checked
        gutterperpendicular.Visible = gutterinsert.Checked
        gutterabsolute.Visible = gutterinsert.Checked
        If InProcess = False Then
            RecalcOffsetsfromAbsolutes()
            ValidateOffsets()
            RecalculateElevationsFromGrades()
        End If
    End Sub
    Private Sub topofcurbinsert_CheckedChanged(sender As Object, e As EventArgs) Handles topofcurbinsert.CheckedChanged
        topofcurboffset.Visible = topofcurbinsert.Checked
        topofcurbdelta.Visible = topofcurbinsert.Checked
        topofcurbgrade.Visible = topofcurbinsert.Checked
        topofcurbelevation.Visible = topofcurbinsert.Checked
        topofcurbdescription.Visible = topofcurbinsert.Checked
        topofcurbparallel.Visible = topofcurbinsert.Checked
        topofcurbperpendicular.Visible = topofcurbinsert.Checked
        topofcurbabsolute.Visible = topofcurbinsert.Checked
        If InProcess = False Then
            RecalcOffsetsfromAbsolutes()
            ValidateOffsets()
            RecalculateElevationsFromGrades()
        End If
    End Sub
    Private Sub frontofhouseinsert_CheckedChanged(sender As Object, e As EventArgs) Handles frontofhouseinsert.CheckedChanged
        frontofhouseoffset.Visible = frontofhouseinsert.Checked
        frontofhousedelta.Visible = frontofhouseinsert.Checked
        frontofhousegrade.Visible = frontofhouseinsert.Checked
        frontofhouseelevation.Visible = frontofhouseinsert.Checked
        frontofhousedescription.Visible = frontofhouseinsert.Checked
        frontofhouseparallel.Visible = frontofhouseinsert.Checked
        frontofhouseperpendicular.Visible = frontofhouseinsert.Checked
        frontofhouseabsolute.Visible = frontofhouseinsert.Checked
        If InProcess = False Then
            RecalcOffsetsfromAbsolutes()
            ValidateOffsets()
            RecalculateElevationsFromGrades()
            ' Switching a house point on or off changes which point the rear point follows, so the
            ' rear delta and grade enabling is refreshed as well.
            Handle_Enable_Of_Last_Delta_and_Grade()
        End If
    End Sub
    Private Sub backofhouseinsert_CheckedChanged(sender As Object, e As EventArgs) Handles backofhouseinsert.CheckedChanged
        backofhouseoffset.Visible = backofhouseinsert.Checked
        backofhousedelta.Visible = backofhouseinsert.Checked
        backofhousegrade.Visible = backofhouseinsert.Checked
        backofhouseelevation.Visible = backofhouseinsert.Checked
        backofhousedescription.Visible = backofhouseinsert.Checked
        backofhouseparallel.Visible = backofhouseinsert.Checked
        backofhouseperpendicular.Visible = backofhouseinsert.Checked
        backofhouseabsolute.Visible = backofhouseinsert.Checked
        If InProcess = False Then
            RecalcOffsetsfromAbsolutes()
            ValidateOffsets()
            RecalculateElevationsFromGrades()
            Handle_Enable_Of_Last_Delta_and_Grade()
        End If
    End Sub
    Private Sub swaleinsert_CheckedChanged(sender As Object, e As EventArgs) Handles swaleinsert.CheckedChanged
        swaleoffset.Visible = swaleinsert.Checked
        swaledelta.Visible = swaleinsert.Checked
        swalegrade.Visible = swaleinsert.Checked
        swaleelevation.Visible = swaleinsert.Checked
        swaledescription.Visible = swaleinsert.Checked
        swaleparallel.Visible = swaleinsert.Checked
        swaleperpendicular.Visible = swaleinsert.Checked
        swaleabsolute.Visible = swaleinsert.Checked
        If InProcess = False Then
            RecalcOffsetsfromAbsolutes()
            ValidateOffsets()
            RecalculateElevationsFromGrades()
            Handle_Enable_Of_Last_Delta_and_Grade()
        End If
    End Sub
    ''' <summary>
    ''' Example: previous 100.54, typed 100.74, offset 10 give delta 0.20 and grade 2. The
    ''' recalculation then writes back 100.74. With a zero offset, the elevation is reset to the
    ''' previous point's instead.
    ''' </summary>
    Private Sub gutterelevation_Leave(sender As Object, e As EventArgs) Handles gutterelevation.Leave
        'just set the delta and then let the delta processing take over
        Dim thisvar As Double = Mdbl(gutterelevation)
        Dim prevvar As Double = Mdbl(clroadelevation)
        Dim deltavar As Double = thisvar - prevvar
        gutterdelta.Text = Mstr(deltavar)
        ' Going through the delta handler keeps the InProcess check and the zero-offset rule in
        ' one place.
        clroadgutterdelta_Leave(Nothing, Nothing)
    End Sub
    Private Sub topofcurbelevation_Leave(sender As Object, e As EventArgs) Handles topofcurbelevation.Leave
        'just set the delta and then let the delta processing take over
        Dim thisvar As Double = Mdbl(topofcurbelevation)
        ' The previous point is the nearest earlier point that is switched on. This order must
        ' match the one in RecalculateElevationsFromGrades, or the delta is measured from the
        ' wrong elevation.
        Dim prevvar As Double
        If gutterinsert.Checked = True Then
            prevvar = Mdbl(gutterelevation)
        Else
            prevvar = Mdbl(clroadelevation)
        End If
        Dim deltavar As Double = thisvar - prevvar
        topofcurbdelta.Text = Mstr(deltavar)
        guttertopofcurbdelta_Leave(Nothing, Nothing)
    End Sub
    Private Sub frontpropertyelevation_Leave(sender As Object, e As EventArgs) Handles frontpropertyelevation.Leave
        'just set the delta and then let the delta processing take over
        Dim thisvar As Double = Mdbl(frontpropertyelevation)
        Dim prevvar As Double
        If topofcurbinsert.Checked = True Then
            prevvar = Mdbl(topofcurbelevation)
        ElseIf gutterinsert.Checked = True Then
            prevvar = Mdbl(gutterelevation)
        Else
            prevvar = Mdbl(clroadelevation)
        End If
        Dim deltavar As Double = thisvar - prevvar
        frontpropertydelta.Text = Mstr(deltavar)
        topofcurbfrontpropertydelta_Leave(Nothing, Nothing)
    End Sub
    Private Sub frontofhouseelevation_Leave(sender As Object, e As EventArgs) Handles frontofhouseelevation.Leave
        'just set the delta and then let the delta processing take over
        Dim thisvar As Double = Mdbl(frontofhouseelevation)
        ' No fallback is needed here, because front property is always in the chain.
        Dim prevvar As Double = Mdbl(frontpropertyelevation)
        Dim deltavar As Double = thisvar - prevvar
        frontofhousedelta.Text = Mstr(deltavar)
        frontpropertyfrontofhousedelta_Leave(Nothing, Nothing)
    End Sub
    Private Sub backofhouseelevation_Leave(sender As Object, e As EventArgs) Handles backofhouseelevation.Leave
        'just set the delta and then let the delta processing take over
        Dim thisvar As Double = Mdbl(backofhouseelevation)
        Dim prevvar As Double
        If frontofhouseinsert.Checked = True Then
            prevvar = Mdbl(frontofhouseelevation)
        Else
            prevvar = Mdbl(frontpropertyelevation)
        End If
        Dim deltavar As Double = thisvar - prevvar
        backofhousedelta.Text = Mstr(deltavar)
        frontofhousebackofhousedelta_Leave(Nothing, Nothing)
    End Sub
    Private Sub swaleelevation_Leave(sender As Object, e As EventArgs) Handles swaleelevation.Leave
        'just set the delta and then let the delta processing take over
        Dim thisvar As Double = Mdbl(swaleelevation)
        Dim prevvar As Double
        If backofhouseinsert.Checked = True Then
            prevvar = Mdbl(backofhouseelevation)
        ElseIf frontofhouseinsert.Checked = True Then
            prevvar = Mdbl(frontofhouseelevation)
        Else
            prevvar = Mdbl(frontpropertyelevation)
        End If
        Dim deltavar As Double = thisvar - prevvar
        swaledelta.Text = Mstr(deltavar)
        backofhouseswaledelta_Leave(Nothing, Nothing)
    End Sub
    Private Sub rearpropertyelevation_Leave(sender As Object, e As EventArgs) Handles rearpropertyelevation.Leave
        'just set the delta and then let the delta processing take over
        Dim thisvar As Double = Mdbl(rearpropertyelevation)
        Dim prevvar As Double
        ' Looks back through swale, back of house and front of house, then front property. This is
        ' the reverse of the recalculation order.
        If swaleinsert.Checked = True Then
            prevvar = Mdbl(swaleelevation)
        ElseIf backofhouseinsert.Checked = True Then
            prevvar = Mdbl(backofhouseelevation)
        ElseIf frontofhouseinsert.Checked = True Then
            prevvar = Mdbl(frontofhouseelevation)
        Else
            prevvar = Mdbl(frontpropertyelevation)
        End If
        Dim deltavar As Double = thisvar - prevvar
        rearpropertydelta.Text = Mstr(deltavar)
        swalerearpropertydelta_Leave(Nothing, Nothing)
    End Sub


    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        _retcode = "ok"
        Me.Close()
    End Sub
    Private Sub cmdSkip_Click(sender As Object, e As EventArgs) Handles cmdSkip.Click
        _retcode = "cancel"
        Me.Close()
    End Sub
    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        _retcode = "exit"
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim thisdwg As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()
        Try
            ' FindFile searches the host application's support paths. It can throw when the help
            ' file is not found, and the catch below covers that.
            Dim helpfile As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm",
                                            thisdwg, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
            Help.ShowHelp(cmdHelp, helpfile, "lot_line-editor.htm")
        Catch ex As System.Exception
            'don't throw an error.  Just ignore it, that's good enough. Keep in mind the .chm file 
            ' may not be distributed
        End Try
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        'save the settings
        SaveSettings()
    End Sub

    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click
        'load the settings
        ReadSettings()
    End Sub


    ''' <summary>
    ''' Choosing a road label style copies it to every other point style box. The rear property has
    ''' none, and each box can still be changed on its own afterwards.
    ''' </summary>
    Private Sub clroadpointstyle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles clroadpointlabelstyle.SelectedIndexChanged
        gutterpointlabelstyle.Text = clroadpointlabelstyle.Text
        topofcurbpointlabelstyle.Text = clroadpointlabelstyle.Text
        frontofhousepointlabelstyle.Text = clroadpointlabelstyle.Text
        backofhousepointlabelstyle.Text = clroadpointlabelstyle.Text
        swalepointlabelstyle.Text = clroadpointlabelstyle.Text
    End Sub


End Class
