' Fills the older lot-line designer form from a nested AutoLISP result buffer, then rebuilds its
' style drop-down lists from the active Civil 3D document. The buffer holds named top-level
' sections: pointstyle, clroad, gutter, topofcurb, frontproperty, frontofhouse, backofhouse, swale
' and rearproperty. Each section holds named sub-groups, and the first value of each sub-group
' lands in a check box, a text control or a form field. A section or sub-group that is absent
' leaves the matching control exactly as it was, so a partial buffer only updates what it names.
' LoadData raises InProcess before touching any control and lowers it only after LoadPointStyles
' has repopulated the combo item lists, so the whole load, list rebuild included, happens inside
' that flag.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Partial Public Class frmLotLineDesignerOld
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks the buffer section by section. Each top-level GetGroup call searches args, while each
    ''' sub-group lookup searches only the section buffer rb. This is why the same keys, such as
    ''' "offset" or "grade", can repeat across sections without clashing. Every read takes element 0
    ''' of the sub-group, so a sub-group that is present but empty makes AsArray(0) throw
    ''' IndexOutOfRangeException, and the rest of the load is skipped.
    ''' </summary>
    Public Sub LoadData(args As ResultBuffer)
        ' Set before the first control write and cleared only on the method's last line. Any code
        ' that checks InProcess sees True for every assignment below and through LoadPointStyles.
        InProcess = True
        Dim rb As ResultBuffer
        Dim mygrade As ResultBuffer
        ' The point style name goes straight into clPointStyle.Text with no conversion. Its item
        ' list is filled later by LoadPointStyles, after this text is set.
        rb = ceResultBuffer.GetGroup(args, "pointstyle")
        If rb IsNot Nothing Then
            clPointStyle.Text = rb.AsArray(0).Value
        End If
        ' Centre-line road section. Only sub-groups found inside this section are applied; the
        ' keys read are insert, offset, delta, grade, elevation, description, parallel,
        ' perpendicular, pointlabelstyle, absolute and handle.
        rb = ceResultBuffer.GetGroup(args, "clroad")
        If rb IsNot Nothing Then
            mygrade = ceResultBuffer.GetGroup(rb, "insert")
            If mygrade IsNot Nothing Then
                ' Boolean flags arrive as LISP atoms. A T atom checks the box and Nil clears it.
                ' Any other type code, such as a number, matches neither branch and leaves the box
                ' unchanged. The same pattern is used for every insert, parallel, perpendicular
                ' and edit flag below.
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    clroadinsert.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    clroadinsert.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "offset")
            If mygrade IsNot Nothing Then
                ' Offset, delta, grade, elevation and absolute values pass through Mstr before
                ' being stored. Description, point label style and handle values are assigned
                ' exactly as received.
                clroadoffset.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "delta")
            If mygrade IsNot Nothing Then
                ' In this section, delta and grade go into the CLDelta and ClGrade members rather
                ' than into text controls on the form. Every other section writes its delta and
                ' grade into visible text boxes.
                CLDelta = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "grade")
            If mygrade IsNot Nothing Then
                ClGrade = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "elevation")
            If mygrade IsNot Nothing Then
                clroadelevation.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "description")
            If mygrade IsNot Nothing Then
                clroaddescription.Text = mygrade.AsArray(0).Value
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "parallel")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    clroadparallel.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    clroadparallel.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "perpendicular")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    clroadperpendicular.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    clroadperpendicular.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "pointlabelstyle")
            If mygrade IsNot Nothing Then
                clroadpointlabelstyle.Text = mygrade.AsArray(0).Value
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "absolute")
            If mygrade IsNot Nothing Then
                clroadabsolute.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "handle")
            If mygrade IsNot Nothing Then
                ' The handle is kept in the clHandle member and is not shown on the form. Each
                ' section that reads a handle keeps it in its own member in the same way.
                clHandle = mygrade.AsArray(0).Value
            End If
        End If
        ' Gutter section. It reads the same eleven keys as clroad, but delta and grade are written
        ' to the gutterdelta and guttergrade text boxes instead of members.
        rb = ceResultBuffer.GetGroup(args, "gutter")
        If rb IsNot Nothing Then
            mygrade = ceResultBuffer.GetGroup(rb, "insert")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    gutterinsert.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    gutterinsert.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "offset")
            If mygrade IsNot Nothing Then
                gutteroffset.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "delta")
            If mygrade IsNot Nothing Then
                gutterdelta.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "grade")
            If mygrade IsNot Nothing Then
                guttergrade.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "elevation")
            If mygrade IsNot Nothing Then
                gutterelevation.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "description")
            If mygrade IsNot Nothing Then
                gutterdescription.Text = mygrade.AsArray(0).Value
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "parallel")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    gutterparallel.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    gutterparallel.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "perpendicular")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    gutterperpendicular.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    gutterperpendicular.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "pointlabelstyle")
            If mygrade IsNot Nothing Then
                gutterpointlabelstyle.Text = mygrade.AsArray(0).Value
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "absolute")
            If mygrade IsNot Nothing Then
                gutterabsolute.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "handle")
            If mygrade IsNot Nothing Then
                GutterHandle = mygrade.AsArray(0).Value
            End If
        End If
        ' Top-of-curb section. It reads the same eleven keys, with each value going to the
        ' topofcurb-prefixed control or to TopOfCurbHandle.
        rb = ceResultBuffer.GetGroup(args, "topofcurb")
        If rb IsNot Nothing Then
            mygrade = ceResultBuffer.GetGroup(rb, "insert")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    topofcurbinsert.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    topofcurbinsert.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "offset")
            If mygrade IsNot Nothing Then
                topofcurboffset.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "delta")
            If mygrade IsNot Nothing Then
                topofcurbdelta.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "grade")
            If mygrade IsNot Nothing Then
                topofcurbgrade.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "elevation")
            If mygrade IsNot Nothing Then
                topofcurbelevation.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "description")
            If mygrade IsNot Nothing Then
                topofcurbdescription.Text = mygrade.AsArray(0).Value
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "parallel")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    topofcurbparallel.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    topofcurbparallel.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "perpendicular")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    topofcurbperpendicular.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    topofcurbperpendicular.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "pointlabelstyle")
            If mygrade IsNot Nothing Then
                topofcurbpointlabelstyle.Text = mygrade.AsArray(0).Value
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "absolute")
            If mygrade IsNot Nothing Then
                topofcurbabsolute.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "handle")
            If mygrade IsNot Nothing Then
                TopOfCurbHandle = mygrade.AsArray(0).Value
            End If
        End If
        ' Front property section. It reads only insert, offset, delta, grade, elevation,
        ' description, absolute and handle. Any parallel, perpendicular or pointlabelstyle group
        ' inside this section is ignored.
        rb = ceResultBuffer.GetGroup(args, "frontproperty")
        If rb IsNot Nothing Then
            mygrade = ceResultBuffer.GetGroup(rb, "insert")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    ' Here the insert flag sets the FrontPropertyInsert member rather than a check
                    ' box. A type code other than T or Nil leaves that member unchanged.
                    FrontPropertyInsert = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    FrontPropertyInsert = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "offset")
            If mygrade IsNot Nothing Then
                frontpropertyoffset.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "delta")
            If mygrade IsNot Nothing Then
                frontpropertydelta.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "grade")
            If mygrade IsNot Nothing Then
                frontpropertygrade.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "elevation")
            If mygrade IsNot Nothing Then
                frontpropertyelevation.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "description")
            If mygrade IsNot Nothing Then
                ' The description goes into the FrontProeprtyDescription member, not a text
                ' control, and is assigned without Mstr.
                FrontProeprtyDescription = mygrade.AsArray(0).Value
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "absolute")
            If mygrade IsNot Nothing Then
                frontpropertyabsolute.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "handle")
            If mygrade IsNot Nothing Then
                FrontPropertyHandle = mygrade.AsArray(0).Value
            End If
        End If
        ' Front-of-house section. It reads the full set of eleven keys, including its own point
        ' label style combo.
        rb = ceResultBuffer.GetGroup(args, "frontofhouse")
        If rb IsNot Nothing Then
            mygrade = ceResultBuffer.GetGroup(rb, "insert")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    frontofhouseinsert.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    frontofhouseinsert.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "offset")
            If mygrade IsNot Nothing Then
                frontofhouseoffset.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "delta")
            If mygrade IsNot Nothing Then
                frontofhousedelta.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "grade")
            If mygrade IsNot Nothing Then
                frontofhousegrade.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "elevation")
            If mygrade IsNot Nothing Then
                frontofhouseelevation.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "description")
            If mygrade IsNot Nothing Then
                frontofhousedescription.Text = mygrade.AsArray(0).Value
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "parallel")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    frontofhouseparallel.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    frontofhouseparallel.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "perpendicular")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    frontofhouseperpendicular.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    frontofhouseperpendicular.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "pointlabelstyle")
            If mygrade IsNot Nothing Then
                frontofhousepointlabelstyle.Text = mygrade.AsArray(0).Value
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "absolute")
            If mygrade IsNot Nothing Then
                frontofhouseabsolute.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "handle")
            If mygrade IsNot Nothing Then
                FrontofHouseHandle = mygrade.AsArray(0).Value
            End If
        End If
        ' Back-of-house section. It reads the same eleven keys, with each value going to the
        ' backofhouse-prefixed control or to BackofHouseHandle.
        rb = ceResultBuffer.GetGroup(args, "backofhouse")
        If rb IsNot Nothing Then
            mygrade = ceResultBuffer.GetGroup(rb, "insert")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    backofhouseinsert.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    backofhouseinsert.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "offset")
            If mygrade IsNot Nothing Then
                backofhouseoffset.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "delta")
            If mygrade IsNot Nothing Then
                backofhousedelta.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "grade")
            If mygrade IsNot Nothing Then
                backofhousegrade.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "elevation")
            If mygrade IsNot Nothing Then
                backofhouseelevation.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "description")
            If mygrade IsNot Nothing Then
                backofhousedescription.Text = mygrade.AsArray(0).Value
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "parallel")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    backofhouseparallel.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    backofhouseparallel.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "perpendicular")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    backofhouseperpendicular.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    backofhouseperpendicular.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "pointlabelstyle")
            If mygrade IsNot Nothing Then
                backofhousepointlabelstyle.Text = mygrade.AsArray(0).Value
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "absolute")
            If mygrade IsNot Nothing Then
                backofhouseabsolute.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "handle")
            If mygrade IsNot Nothing Then
                BackofHouseHandle = mygrade.AsArray(0).Value
            End If
        End If
        ' Swale section. It reads the same eleven keys, with each value going to the
        ' swale-prefixed control or to SwaleHandle.
        rb = ceResultBuffer.GetGroup(args, "swale")
        If rb IsNot Nothing Then
            mygrade = ceResultBuffer.GetGroup(rb, "insert")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    swaleinsert.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    swaleinsert.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "offset")
            If mygrade IsNot Nothing Then
                swaleoffset.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "delta")
            If mygrade IsNot Nothing Then
                swaledelta.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "grade")
            If mygrade IsNot Nothing Then
                swalegrade.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "elevation")
            If mygrade IsNot Nothing Then
                swaleelevation.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "description")
            If mygrade IsNot Nothing Then
                swaledescription.Text = mygrade.AsArray(0).Value
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "parallel")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    swaleparallel.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    swaleparallel.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "perpendicular")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    swaleperpendicular.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    swaleperpendicular.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "pointlabelstyle")
            If mygrade IsNot Nothing Then
                swalepointlabelstyle.Text = mygrade.AsArray(0).Value
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "absolute")
            If mygrade IsNot Nothing Then
                swaleabsolute.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "handle")
            If mygrade IsNot Nothing Then
                SwaleHandle = mygrade.AsArray(0).Value
            End If
        End If
        ' Rear property section. It differs from the others: the flag key is "edit" rather than
        ' "insert", and it drives rearpropertyelevationedit. No parallel, perpendicular or
        ' pointlabelstyle keys are read for this section.
        rb = ceResultBuffer.GetGroup(args, "rearproperty")
        If rb IsNot Nothing Then
            mygrade = ceResultBuffer.GetGroup(rb, "edit")
            If mygrade IsNot Nothing Then
                If mygrade.AsArray(0).TypeCode = CInt(LispDataType.T_atom) Then
                    rearpropertyelevationedit.Checked = True
                ElseIf mygrade.AsArray(0).TypeCode = CInt(LispDataType.Nil) Then
                    rearpropertyelevationedit.Checked = False
                End If
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "offset")
            If mygrade IsNot Nothing Then
                rearpropertyoffset.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "delta")
            If mygrade IsNot Nothing Then
                rearpropertydelta.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "grade")
            If mygrade IsNot Nothing Then
                rearpropertygrade.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "elevation")
            If mygrade IsNot Nothing Then
                rearpropertyelevation.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "description")
            If mygrade IsNot Nothing Then
                rearpropertydescription.Text = mygrade.AsArray(0).Value
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "absolute")
            If mygrade IsNot Nothing Then
                rearpropertyabsolute.Text = Mstr(mygrade.AsArray(0).Value)
            End If
            mygrade = ceResultBuffer.GetGroup(rb, "handle")
            If mygrade IsNot Nothing Then
                RearPropertyHandle = mygrade.AsArray(0).Value
            End If
        End If
        ' Runs after every Text assignment above, so each combo receives its item list after its
        ' text has already been set from the buffer. InProcess is still True during this call.
        LoadPointStyles()
        InProcess = False
    End Sub
    ''' <summary>
    ''' Reads the names of the active Civil 3D document's point styles and point label styles
    ''' through the COM interop objects. The point style names fill clPointStyle, and the single
    ''' label style list is copied into all six section label combos. Every target combo is cleared
    ''' first, so calling this repeatedly replaces the entries rather than appending duplicates.
    ''' </summary>
    Private Sub LoadPointStyles()
        ' adoc is taken from ActiveDocument once and used for the label styles. The point style
        ' loop reads ActiveDocument again, so both lists come from whichever document is active
        ' when each loop starts.
        Dim adoc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim poitstylelist As New System.Collections.ArrayList
        Dim ePointStyle As Autodesk.AECC.Interop.Land.AeccPointStyle
        For Each ePointStyle In ceApp.AeccCOMApp.ActiveDocument.PointStyles
            poitstylelist.Add(ePointStyle.Name)
        Next
        ' Only the point style names are sorted, using ArrayList.Sort's default string comparison.
        ' The label style names keep the order in which the document's collection enumerates them.
        poitstylelist.Sort()
        Dim eLabel As Autodesk.AECC.Interop.Land.AeccLabelStyle
        Dim labelstylelist As New System.Collections.ArrayList
        For Each eLabel In adoc.PointLabelStyles
            labelstylelist.Add(eLabel.Name)
        Next
        ' ToArray is called once per combo, so each combo gets its own object array built from the
        ' same list of names.
        clroadpointlabelstyle.Items.Clear()
        clroadpointlabelstyle.Items.AddRange(labelstylelist.ToArray)
        gutterpointlabelstyle.Items.Clear()
        gutterpointlabelstyle.Items.AddRange(labelstylelist.ToArray)
        topofcurbpointlabelstyle.Items.Clear()
        topofcurbpointlabelstyle.Items.AddRange(labelstylelist.ToArray)
        frontofhousepointlabelstyle.Items.Clear()
        frontofhousepointlabelstyle.Items.AddRange(labelstylelist.ToArray)
        backofhousepointlabelstyle.Items.Clear()
        backofhousepointlabelstyle.Items.AddRange(labelstylelist.ToArray)
        swalepointlabelstyle.Items.Clear()
        swalepointlabelstyle.Items.AddRange(labelstylelist.ToArray)
        ' clPointStyle is the only combo that receives point style names; the six section combos
        ' above all receive point label style names.
        clPointStyle.Items.Clear()
        clPointStyle.Items.AddRange(poitstylelist.ToArray)
    End Sub
End Class
