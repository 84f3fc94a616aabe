' Drives a lot-line cross-section dialog inside AutoCAD: a chain of rows runs from the road
' centerline through gutter, top of curb, front property, front of house, back of house and swale
' to the rear property line, and each row holds an offset from the previous row in use, an
' absolute distance, a grade, a delta and an elevation. LoadData fills the controls from a
' ResultBuffer with one group per row, and ReturnCode packs the same keys back once OK, Skip or
' Exit has set the return code. Editing an offset, grade, delta, elevation or insert checkbox runs
' ValidateOffsets to fit the offsets between the two property lines, then
' RecalculateElevationsFromGrades to carry elevations down the chain. The shared InProcess flag
' stops these handlers from recalculating while values are loaded or written in bulk. SaveSettings
' and ReadSettings keep a subset of the values as appSettings entries in an XML file.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand

''' <summary>
''' The front property and rear property rows are always part of the chain, with no insert checkbox
''' on the form; the gutter, top of curb, front of house, back of house and swale rows count only
''' while their insert box is checked. Option Compare Text makes every = and &lt;&gt; string test in
''' this file ignore letter case.
''' </summary>
Public Class frmLotLineDesignerOld
    ''' <summary>
    ''' Raised by LoadData, ReadSettings and the recalculation routines while they write many
    ''' controls. Handlers that test it still update visibility but skip recalculating, so one
    ''' change does not set off a cascade of partial recalculations. Routines that raise it save the
    ''' old value and restore it, so a nested call does not clear it early.
    ''' </summary>
    Dim InProcess As Boolean = False
    ''' <summary>
    ''' Written only by the OK, Skip and Exit buttons and read by ReturnCode as "returncode". It
    ''' starts as "cancel", so closing the form any other way reports cancel.
    ''' </summary>
    Public _retcode As String = "cancel"
    ''' <summary>
    ''' Handles read from the "handle" entry of each row's group in LoadData and passed back
    ''' unchanged by ReturnCode. An empty handle means none was supplied, and ReturnCode then leaves
    ''' the key out.
    ''' </summary>
    Dim clHandle As String = ""
    Dim GutterHandle As String = ""
    Dim TopOfCurbHandle As String = ""
    Dim FrontPropertyHandle As String = ""
    Dim FrontofHouseHandle As String = ""
    Dim BackofHouseHandle As String = ""
    Dim SwaleHandle As String = ""
    Dim RearPropertyHandle As String = ""
    ''' <summary>
    ''' The centerline delta and grade are kept in fields rather than in form controls. They pass
    ''' from LoadData to ReturnCode untouched, apart from the two-decimal rounding applied on load.
    ''' </summary>
    Dim CLDelta As Double = 0.0
    Dim ClGrade As Double = 0.0
    ''' <summary>
    ''' The front property row's insert state and description also live only in fields. LoadData
    ''' fills them and ReturnCode echoes them, and nothing on the form changes them in between.
    ''' </summary>
    Dim FrontPropertyInsert As Boolean = False
    Dim FrontProeprtyDescription As String = ""
    ''' <summary>
    ''' Reads one nested group per row ("clroad", "gutter", "topofcurb", "frontproperty",
    ''' "frontofhouse", "backofhouse", "swale", "rearproperty"), and inside each group the named
    ''' entries. A missing group or entry leaves the control at its current value, so partial input
    ''' is accepted. InProcess stays raised throughout, so the CheckedChanged handlers fired here
    ''' only switch visibility, and no offsets or elevations are recalculated on load.
    ''' </summary>
    Public Sub LoadData(ByVal args As ResultBuffer)
        InProcess = True
        Dim setting As ResultBuffer
        setting = ceResultBuffer.GetGroup(args, "pointstyle")
        ' The first item of each group holds the value, and it is assigned straight to the control
        ' text.
        If Not setting Is Nothing Then clPointStyle.Text = setting.AsArray(0).Value
        setting = ceResultBuffer.GetGroup(args, "clroad")
        Dim ins As ResultBuffer
        If Not setting Is Nothing Then
            ins = ceResultBuffer.GetGroup(setting, "insert")
            If Not ins Is Nothing Then
                ' Only these two type codes set the checkbox. An entry carrying any other type
                ' code leaves the box as it was.
                If ins.AsArray(0).TypeCode = 5021 Then clroadinsert.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then clroadinsert.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "offset")
            ' Mstr rounds the numeric value to two decimals before showing it, so 12.3456 appears
            ' as "12.35". A value that cannot convert to Double makes the conversion throw and
            ' ends the load at that entry.
            If Not ins Is Nothing Then clroadoffset.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "delta")
            ' Mstr returns a string that is converted back to Double for the field, so CLDelta
            ' keeps only the rounded two-decimal value.
            If Not ins Is Nothing Then CLDelta = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "grade")
            If Not ins Is Nothing Then ClGrade = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "elevation")
            If Not ins Is Nothing Then clroadelevation.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "description")
            If Not ins Is Nothing Then clroaddescription.Text = ins.AsArray(0).Value
            ins = ceResultBuffer.GetGroup(setting, "parallel")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then clroadparallel.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then clroadparallel.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "perpendicular")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then clroadperpendicular.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then clroadperpendicular.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "pointlabelstyle")
            If Not ins Is Nothing Then clroadpointlabelstyle.Text = ins.AsArray(0).Value
            ins = ceResultBuffer.GetGroup(setting, "absolute")
            If Not ins Is Nothing Then clroadabsolute.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "handle")
            ' Stored as text and only echoed back by ReturnCode, which leaves it out when it is
            ' empty.
            If Not ins Is Nothing Then clHandle = ins.AsArray(0).Value
        End If
        setting = ceResultBuffer.GetGroup(args, "gutter")
        If Not setting Is Nothing Then
            ins = ceResultBuffer.GetGroup(setting, "insert")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then gutterinsert.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then gutterinsert.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "offset")
            If Not ins Is Nothing Then gutteroffset.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "delta")
            If Not ins Is Nothing Then gutterdelta.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "grade")
            If Not ins Is Nothing Then guttergrade.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "elevation")
            If Not ins Is Nothing Then gutterelevation.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "description")
            If Not ins Is Nothing Then gutterdescription.Text = ins.AsArray(0).Value
            ins = ceResultBuffer.GetGroup(setting, "parallel")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then gutterparallel.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then gutterparallel.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "perpendicular")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then gutterperpendicular.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then gutterperpendicular.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "pointlabelstyle")
            If Not ins Is Nothing Then gutterpointlabelstyle.Text = ins.AsArray(0).Value
            ins = ceResultBuffer.GetGroup(setting, "absolute")
            If Not ins Is Nothing Then gutterabsolute.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "handle")
            If Not ins Is Nothing Then GutterHandle = ins.AsArray(0).Value
        End If
        setting = ceResultBuffer.GetGroup(args, "topofcurb")
        If Not setting Is Nothing Then
            ins = ceResultBuffer.GetGroup(setting, "insert")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then topofcurbinsert.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then topofcurbinsert.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "offset")
            If Not ins Is Nothing Then topofcurboffset.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "delta")
            If Not ins Is Nothing Then topofcurbdelta.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "grade")
            If Not ins Is Nothing Then topofcurbgrade.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "elevation")
            If Not ins Is Nothing Then topofcurbelevation.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "description")
            If Not ins Is Nothing Then topofcurbdescription.Text = ins.AsArray(0).Value
            ins = ceResultBuffer.GetGroup(setting, "parallel")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then topofcurbparallel.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then topofcurbparallel.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "perpendicular")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then topofcurbperpendicular.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then topofcurbperpendicular.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "pointlabelstyle")
            If Not ins Is Nothing Then topofcurbpointlabelstyle.Text = ins.AsArray(0).Value
            ins = ceResultBuffer.GetGroup(setting, "absolute")
            If Not ins Is Nothing Then topofcurbabsolute.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "handle")
            If Not ins Is Nothing Then TopOfCurbHandle = ins.AsArray(0).Value
        End If
        setting = ceResultBuffer.GetGroup(args, "frontproperty")
        If Not setting Is Nothing Then
            ins = ceResultBuffer.GetGroup(setting, "insert")
            If Not ins Is Nothing Then
                ' The front property row has no insert checkbox, so this state goes into
                ' FrontPropertyInsert. ReturnCode sends it back unchanged.
                If ins.AsArray(0).TypeCode = 5021 Then FrontPropertyInsert = True
                If ins.AsArray(0).TypeCode = 5019 Then FrontPropertyInsert = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "offset")
            If Not ins Is Nothing Then frontpropertyoffset.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "delta")
            If Not ins Is Nothing Then frontpropertydelta.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "grade")
            If Not ins Is Nothing Then frontpropertygrade.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "elevation")
            If Not ins Is Nothing Then frontpropertyelevation.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "description")
            ' Held in a field, not a control, so it is returned exactly as received.
            If Not ins Is Nothing Then FrontProeprtyDescription = ins.AsArray(0).Value
            ins = ceResultBuffer.GetGroup(setting, "absolute")
            If Not ins Is Nothing Then frontpropertyabsolute.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "handle")
            If Not ins Is Nothing Then FrontPropertyHandle = ins.AsArray(0).Value
        End If
        setting = ceResultBuffer.GetGroup(args, "frontofhouse")
        If Not setting Is Nothing Then
            ins = ceResultBuffer.GetGroup(setting, "insert")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then frontofhouseinsert.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then frontofhouseinsert.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "offset")
            If Not ins Is Nothing Then frontofhouseoffset.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "delta")
            If Not ins Is Nothing Then frontofhousedelta.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "grade")
            If Not ins Is Nothing Then frontofhousegrade.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "elevation")
            If Not ins Is Nothing Then frontofhouseelevation.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "description")
            If Not ins Is Nothing Then frontofhousedescription.Text = ins.AsArray(0).Value
            ins = ceResultBuffer.GetGroup(setting, "parallel")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then frontofhouseparallel.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then frontofhouseparallel.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "perpendicular")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then frontofhouseperpendicular.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then frontofhouseperpendicular.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "pointlabelstyle")
            If Not ins Is Nothing Then frontofhousepointlabelstyle.Text = ins.AsArray(0).Value
            ins = ceResultBuffer.GetGroup(setting, "absolute")
            If Not ins Is Nothing Then frontofhouseabsolute.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "handle")
            If Not ins Is Nothing Then FrontofHouseHandle = ins.AsArray(0).Value
        End If
        setting = ceResultBuffer.GetGroup(args, "backofhouse")
        If Not setting Is Nothing Then
            ins = ceResultBuffer.GetGroup(setting, "insert")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then backofhouseinsert.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then backofhouseinsert.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "offset")
            If Not ins Is Nothing Then backofhouseoffset.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "delta")
            If Not ins Is Nothing Then backofhousedelta.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "grade")
            If Not ins Is Nothing Then backofhousegrade.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "elevation")
            If Not ins Is Nothing Then backofhouseelevation.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "description")
            If Not ins Is Nothing Then backofhousedescription.Text = ins.AsArray(0).Value
            ins = ceResultBuffer.GetGroup(setting, "parallel")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then backofhouseparallel.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then backofhouseparallel.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "perpendicular")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then backofhouseperpendicular.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then backofhouseperpendicular.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "pointlabelstyle")
            If Not ins Is Nothing Then backofhousepointlabelstyle.Text = ins.AsArray(0).Value
            ins = ceResultBuffer.GetGroup(setting, "absolute")
            If Not ins Is Nothing Then backofhouseabsolute.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "handle")
            If Not ins Is Nothing Then BackofHouseHandle = ins.AsArray(0).Value
        End If
        setting = ceResultBuffer.GetGroup(args, "swale")
        If Not setting Is Nothing Then
            ins = ceResultBuffer.GetGroup(setting, "insert")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then swaleinsert.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then swaleinsert.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "offset")
            If Not ins Is Nothing Then swaleoffset.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "delta")
            If Not ins Is Nothing Then swaledelta.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "grade")
            If Not ins Is Nothing Then swalegrade.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "elevation")
            If Not ins Is Nothing Then swaleelevation.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "description")
            If Not ins Is Nothing Then swaledescription.Text = ins.AsArray(0).Value
            ins = ceResultBuffer.GetGroup(setting, "parallel")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then swaleparallel.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then swaleparallel.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "perpendicular")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then swaleperpendicular.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then swaleperpendicular.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "pointlabelstyle")
            If Not ins Is Nothing Then swalepointlabelstyle.Text = ins.AsArray(0).Value
            ins = ceResultBuffer.GetGroup(setting, "absolute")
            If Not ins Is Nothing Then swaleabsolute.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "handle")
            If Not ins Is Nothing Then SwaleHandle = ins.AsArray(0).Value
        End If
        setting = ceResultBuffer.GetGroup(args, "rearproperty")
        If Not setting Is Nothing Then
            ' The rear property row uses "edit" in place of "insert". It chooses whether the rear
            ' elevation is computed from its grade or its grade is computed from a typed elevation
            ' (see RecalculateElevationsFromGrades).
            ins = ceResultBuffer.GetGroup(setting, "edit")
            If Not ins Is Nothing Then
                If ins.AsArray(0).TypeCode = 5021 Then rearpropertyelevationedit.Checked = True
                If ins.AsArray(0).TypeCode = 5019 Then rearpropertyelevationedit.Checked = False
            End If
            ins = ceResultBuffer.GetGroup(setting, "offset")
            If Not ins Is Nothing Then rearpropertyoffset.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "delta")
            If Not ins Is Nothing Then rearpropertydelta.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "grade")
            If Not ins Is Nothing Then rearpropertygrade.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "elevation")
            If Not ins Is Nothing Then rearpropertyelevation.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "description")
            If Not ins Is Nothing Then rearpropertydescription.Text = ins.AsArray(0).Value
            ins = ceResultBuffer.GetGroup(setting, "absolute")
            If Not ins Is Nothing Then rearpropertyabsolute.Text = Mstr(ins.AsArray(0).Value)
            ins = ceResultBuffer.GetGroup(setting, "handle")
            If Not ins Is Nothing Then RearPropertyHandle = ins.AsArray(0).Value
        End If
        ' Runs last, after every Text value has been set, and replaces the item lists of the style
        ' combo boxes with the active drawing's current styles.
        LoadPointStyles()
        InProcess = False
    End Sub
    ''' <summary>
    ''' Reads the active Civil document's point styles and point label styles by name. It feeds the
    ''' label style names to the six row combos and the point style names to the single point style
    ''' combo.
    ''' </summary>
    Private Sub LoadPointStyles()

        Dim doc As Autodesk.AECC.Interop.UiLand.AeccDocument
        doc = ceApp.AeccCOMApp.ActiveDocument
        Dim pointstylelist As New ArrayList
        For Each pointstyle As AeccPointStyle In ceApp.AeccCOMApp.ActiveDocument.PointStyles
            pointstylelist.Add(pointstyle.Name)
        Next
        ' Point style names are sorted alphabetically. The label style list below is not sorted
        ' and keeps the order of the document's collection.
        pointstylelist.Sort()
        Dim labelstylelist As New ArrayList
        For Each labelstyle As AeccLabelStyle In doc.PointLabelStyles
            labelstylelist.Add(labelstyle.Name)
        Next
        ' ToArray builds a new array on every call, so each combo gets its own copy of the names.
        ' Clear runs first, so calling this again does not add the names twice.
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
        ' This combo is the one LoadData fills from the top-level "pointstyle" entry and
        ' ReturnCode reads back under the same key.
        clPointStyle.Items.Clear()
        clPointStyle.Items.AddRange(pointstylelist.ToArray)
    End Sub
    ''' <summary>
    ''' Builds the reply to the caller as one ResultBuffer holding "returncode" and "pointstyle"
    ''' strings, followed by one nested buffer per row under the same group keys LoadData reads. A
    ''' reply can therefore be fed straight back into LoadData. Text boxes are read through Mdbl, so
    ''' an empty box comes out as 0, and text that is not a number makes this getter throw.
    ''' </summary>
    Public ReadOnly Property ReturnCode() As ResultBuffer
        Get
            Dim code As New ResultBuffer
            ' Always the first entry, so the caller can test it before it reads the row groups.
            ceResultBuffer.AddStringToResult(code, "returncode", _retcode)
            ceResultBuffer.AddStringToResult(code, "pointstyle", clPointStyle.Text)
            Dim setting As New ResultBuffer
            ceResultBuffer.AddDoubleToResult(setting, "offset", Mdbl(clroadoffset))
            ceResultBuffer.AddDoubleToResult(setting, "elevation", Mdbl(clroadelevation))
            ' The centerline delta and grade come from the fields loaded earlier, not from any
            ' control.
            ceResultBuffer.AddDoubleToResult(setting, "delta", CLDelta)
            ceResultBuffer.AddDoubleToResult(setting, "grade", ClGrade)
            ceResultBuffer.AddStringToResult(setting, "description", clroaddescription.Text)
            ceResultBuffer.AddBooleanToResult(setting, "insert", clroadinsert.Checked)
            ceResultBuffer.AddStringToResult(setting, "pointlabelstyle", clroadpointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(setting, "absolute", Mdbl(clroadabsolute))
            ceResultBuffer.AddBooleanToResult(setting, "parallel", clroadparallel.Checked)
            ceResultBuffer.AddBooleanToResult(setting, "perpendicular", clroadperpendicular.Checked)
            ' Compared with "" so that only handles actually supplied are passed back. A row with
            ' no handle has no "handle" key in the reply.
            If clHandle <> "" Then ceResultBuffer.AddStringToResult(setting, "handle", clHandle)

            ' The finished row buffer is nested under its key, and `setting` is then replaced with
            ' a fresh buffer so the rows never share entries.
            ceResultBuffer.AddResultBufferToResult(code, "clroad", setting)
            setting = New ResultBuffer
            ceResultBuffer.AddDoubleToResult(setting, "offset", Mdbl(gutteroffset))
            ceResultBuffer.AddDoubleToResult(setting, "elevation", Mdbl(gutterelevation))
            ceResultBuffer.AddStringToResult(setting, "description", gutterdescription.Text)
            ceResultBuffer.AddBooleanToResult(setting, "insert", gutterinsert.Checked)
            ceResultBuffer.AddDoubleToResult(setting, "delta", Mdbl(gutterdelta))
            ceResultBuffer.AddDoubleToResult(setting, "grade", Mdbl(guttergrade))
            ceResultBuffer.AddStringToResult(setting, "pointlabelstyle", gutterpointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(setting, "absolute", Mdbl(gutterabsolute))
            ceResultBuffer.AddBooleanToResult(setting, "parallel", gutterparallel.Checked)
            ceResultBuffer.AddBooleanToResult(setting, "perpendicular", gutterperpendicular.Checked)
            If GutterHandle <> "" Then ceResultBuffer.AddStringToResult(setting, "handle", GutterHandle)
            ceResultBuffer.AddResultBufferToResult(code, "gutter", setting)
            setting = New ResultBuffer
            ceResultBuffer.AddDoubleToResult(setting, "offset", Mdbl(topofcurboffset))
            ceResultBuffer.AddDoubleToResult(setting, "elevation", Mdbl(topofcurbelevation))
            ceResultBuffer.AddStringToResult(setting, "description", topofcurbdescription.Text)
            ceResultBuffer.AddBooleanToResult(setting, "insert", topofcurbinsert.Checked)
            ceResultBuffer.AddDoubleToResult(setting, "delta", Mdbl(topofcurbdelta))
            ceResultBuffer.AddDoubleToResult(setting, "grade", Mdbl(topofcurbgrade))
            ceResultBuffer.AddStringToResult(setting, "pointlabelstyle", topofcurbpointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(setting, "absolute", Mdbl(topofcurbabsolute))
            ceResultBuffer.AddBooleanToResult(setting, "parallel", topofcurbparallel.Checked)
            ceResultBuffer.AddBooleanToResult(setting, "perpendicular", topofcurbperpendicular.Checked)
            If TopOfCurbHandle <> "" Then ceResultBuffer.AddStringToResult(setting, "handle", TopOfCurbHandle)
            ceResultBuffer.AddResultBufferToResult(code, "topofcurb", setting)

            setting = New ResultBuffer
            ceResultBuffer.AddDoubleToResult(setting, "offset", Mdbl(frontpropertyoffset))
            ceResultBuffer.AddDoubleToResult(setting, "elevation", Mdbl(frontpropertyelevation))
            ' The front property description and insert flag come from fields that LoadData filled
            ' and the form never changes.
            ceResultBuffer.AddStringToResult(setting, "description", FrontProeprtyDescription)
            ceResultBuffer.AddBooleanToResult(setting, "insert", FrontPropertyInsert)
            ceResultBuffer.AddDoubleToResult(setting, "delta", Mdbl(frontpropertydelta))
            ceResultBuffer.AddDoubleToResult(setting, "grade", Mdbl(frontpropertygrade))
            ' The front property row has no label style combo and no parallel or perpendicular
            ' boxes, so an empty style is written and those two booleans are left out.
            ceResultBuffer.AddStringToResult(setting, "pointlabelstyle", "")
            ceResultBuffer.AddDoubleToResult(setting, "absolute", Mdbl(frontpropertyabsolute))
            If FrontPropertyHandle <> "" Then ceResultBuffer.AddStringToResult(setting, "handle", FrontPropertyHandle)
            ceResultBuffer.AddResultBufferToResult(code, "frontproperty", setting)
            setting = New ResultBuffer
            ceResultBuffer.AddDoubleToResult(setting, "offset", Mdbl(frontofhouseoffset))
            ceResultBuffer.AddDoubleToResult(setting, "elevation", Mdbl(frontofhouseelevation))
            ceResultBuffer.AddStringToResult(setting, "description", frontofhousedescription.Text)
            ceResultBuffer.AddBooleanToResult(setting, "insert", frontofhouseinsert.Checked)
            ceResultBuffer.AddDoubleToResult(setting, "delta", Mdbl(frontofhousedelta))
            ceResultBuffer.AddDoubleToResult(setting, "grade", Mdbl(frontofhousegrade))
            ceResultBuffer.AddStringToResult(setting, "pointlabelstyle", frontofhousepointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(setting, "absolute", Mdbl(frontofhouseabsolute))
            ceResultBuffer.AddBooleanToResult(setting, "parallel", frontofhouseparallel.Checked)
            ceResultBuffer.AddBooleanToResult(setting, "perpendicular", frontofhouseperpendicular.Checked)
            If FrontofHouseHandle <> "" Then ceResultBuffer.AddStringToResult(setting, "handle", FrontofHouseHandle)
            ceResultBuffer.AddResultBufferToResult(code, "frontofhouse", setting)
            setting = New ResultBuffer
            ceResultBuffer.AddDoubleToResult(setting, "offset", Mdbl(backofhouseoffset))
            ceResultBuffer.AddDoubleToResult(setting, "elevation", Mdbl(backofhouseelevation))
            ceResultBuffer.AddStringToResult(setting, "description", backofhousedescription.Text)
            ceResultBuffer.AddBooleanToResult(setting, "insert", backofhouseinsert.Checked)
            ceResultBuffer.AddDoubleToResult(setting, "delta", Mdbl(backofhousedelta))
            ceResultBuffer.AddDoubleToResult(setting, "grade", Mdbl(backofhousegrade))
            ceResultBuffer.AddStringToResult(setting, "pointlabelstyle", backofhousepointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(setting, "absolute", Mdbl(backofhouseabsolute))
            ceResultBuffer.AddBooleanToResult(setting, "parallel", backofhouseparallel.Checked)
            ceResultBuffer.AddBooleanToResult(setting, "perpendicular", backofhouseperpendicular.Checked)
            If BackofHouseHandle <> "" Then ceResultBuffer.AddStringToResult(setting, "handle", BackofHouseHandle)
            ceResultBuffer.AddResultBufferToResult(code, "backofhouse", setting)
            setting = New ResultBuffer
            ceResultBuffer.AddDoubleToResult(setting, "offset", Mdbl(swaleoffset))
            ceResultBuffer.AddDoubleToResult(setting, "elevation", Mdbl(swaleelevation))
            ceResultBuffer.AddStringToResult(setting, "description", swaledescription.Text)
            ceResultBuffer.AddBooleanToResult(setting, "insert", swaleinsert.Checked)
            ceResultBuffer.AddDoubleToResult(setting, "delta", Mdbl(swaledelta))
            ceResultBuffer.AddDoubleToResult(setting, "grade", Mdbl(swalegrade))
            ceResultBuffer.AddStringToResult(setting, "pointlabelstyle", swalepointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(setting, "absolute", Mdbl(swaleabsolute))
            ceResultBuffer.AddBooleanToResult(setting, "parallel", swaleparallel.Checked)
            ceResultBuffer.AddBooleanToResult(setting, "perpendicular", swaleperpendicular.Checked)
            If SwaleHandle <> "" Then ceResultBuffer.AddStringToResult(setting, "handle", SwaleHandle)
            ceResultBuffer.AddResultBufferToResult(code, "swale", setting)
            setting = New ResultBuffer
            ' The rear property row also has no label style combo, so its style is written empty.
            ' Parallel and perpendicular are left out here as well.
            ceResultBuffer.AddDoubleToResult(setting, "offset", Mdbl(rearpropertyoffset))
            ceResultBuffer.AddDoubleToResult(setting, "elevation", Mdbl(rearpropertyelevation))
            ceResultBuffer.AddDoubleToResult(setting, "delta", Mdbl(rearpropertydelta))
            ceResultBuffer.AddDoubleToResult(setting, "grade", Mdbl(rearpropertygrade))
            ceResultBuffer.AddStringToResult(setting, "pointlabelstyle", "")
            ceResultBuffer.AddStringToResult(setting, "description", rearpropertydescription.Text)
            ' Written under "edit", the same key LoadData reads for this row.
            ceResultBuffer.AddBooleanToResult(setting, "edit", rearpropertyelevationedit.Checked)
            ceResultBuffer.AddDoubleToResult(setting, "absolute", Mdbl(rearpropertyabsolute))
            If RearPropertyHandle <> "" Then ceResultBuffer.AddStringToResult(setting, "handle", RearPropertyHandle)
            ceResultBuffer.AddResultBufferToResult(code, "rearproperty", setting)

            Return code
        End Get
    End Property
    ''' <summary>
    ''' Writes a selection of the form's values to an XML file of appSettings "add" entries. The
    ''' file is first created with an empty configuration skeleton if it does not exist yet, then
    ''' loaded, updated key by key and saved. Cancelling the dialog writes nothing. Elevations,
    ''' absolutes and the front and rear property offsets are not written; ReadSettings rebuilds the
    ''' derived values by recalculating.
    ''' </summary>
    Public Sub SaveSettings()
        Dim saveFileDialog1 As New SaveFileDialog()
        saveFileDialog1.InitialDirectory = ""
        saveFileDialog1.Filter = "xml files (*.xml)|*.xml|All files (*.*)|*.*"
        saveFileDialog1.DefaultExt = ".xml"
        saveFileDialog1.FilterIndex = 1
        saveFileDialog1.RestoreDirectory = True

        If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' An existing file is kept as it is, so its other entries survive and only the keys
            ' below are added or overwritten.
            If Not System.IO.File.Exists(saveFileDialog1.FileName) Then
                Dim sw As New System.IO.StreamWriter(System.IO.File.Open(saveFileDialog1.FileName, IO.FileMode.Create))
                sw.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
                sw.WriteLine("<configuration>")
                sw.WriteLine("  <appSettings>")
                sw.WriteLine("    <!--   User application and configured property settings go here.-->")
                sw.WriteLine("    <!--   Example: <add key=""settingName"" value=""settingValue""/> -->")
                sw.WriteLine("  </appSettings>")
                sw.WriteLine("</configuration>")

                ' The writer must be closed before XmlDocument.Load opens the same path.
                sw.Close()
            End If
            Dim xd As New Xml.XmlDocument
            xd.Load(saveFileDialog1.FileName)
            SaveSetting(xd, "pointlabelstyle", clPointStyle.Text)
            ' SaveSetting takes a String, so the Double from Mdbl is turned into text with the
            ' current culture. ReadSettings later puts that text straight back into the text box.
            SaveSetting(xd, "clroadoffset", Mdbl(clroadoffset))
            SaveSetting(xd, "clroaddescription", clroaddescription.Text)
            ' A Boolean becomes "True" or "False" here. MBool in ReadSettings accepts "True" in
            ' any letter case.
            SaveSetting(xd, "clroadinsert", clroadinsert.Checked)
            SaveSetting(xd, "clroadpointstyle", clroadpointlabelstyle.Text)
            SaveSetting(xd, "clroadparallel", clroadparallel.Checked)
            SaveSetting(xd, "clroadperpendicular", clroadperpendicular.Checked)
            ' Grade keys are named after the two rows the grade lies between, so
            ' "clroadguttergrade" holds the gutter grade. ReadSettings pairs each key with the
            ' same control, and the names must stay matched on both sides.
            SaveSetting(xd, "clroadguttergrade", Mdbl(guttergrade))
            SaveSetting(xd, "gutteroffset", Mdbl(gutteroffset))
            SaveSetting(xd, "gutterdescription", gutterdescription.Text)
            SaveSetting(xd, "gutterinsert", gutterinsert.Checked)
            SaveSetting(xd, "gutterpointstyle", gutterpointlabelstyle.Text)
            SaveSetting(xd, "gutterparallel", gutterparallel.Checked)
            SaveSetting(xd, "gutterperpendicular", gutterperpendicular.Checked)
            SaveSetting(xd, "guttertopofcurbgrade", Mdbl(topofcurbgrade))
            SaveSetting(xd, "topofcurboffset", Mdbl(topofcurboffset))
            SaveSetting(xd, "topofcurbdescription", topofcurbdescription.Text)
            SaveSetting(xd, "topofcurbinsert", topofcurbinsert.Checked)
            SaveSetting(xd, "topofcurbpointstyle", topofcurbpointlabelstyle.Text)
            SaveSetting(xd, "topofcurbparallel", topofcurbparallel.Checked)
            SaveSetting(xd, "topofcurbperpendicular", topofcurbperpendicular.Checked)
            SaveSetting(xd, "topofcurbfrontpropertygrade", Mdbl(frontpropertygrade))
            SaveSetting(xd, "frontpropertyfrontofhousegrade", Mdbl(frontofhousegrade))
            SaveSetting(xd, "frontofhouseoffset", Mdbl(frontofhouseoffset))
            SaveSetting(xd, "frontofhousedescription", frontofhousedescription.Text)
            SaveSetting(xd, "frontofhouseinsert", frontofhouseinsert.Checked)
            SaveSetting(xd, "frontofhousepointstyle", frontofhousepointlabelstyle.Text)
            SaveSetting(xd, "frontofhouseparallel", frontofhouseparallel.Checked)
            SaveSetting(xd, "frontofhouseperpendicular", frontofhouseperpendicular.Checked)
            SaveSetting(xd, "frontofhousebackofhousegrade", Mdbl(backofhousegrade))
            SaveSetting(xd, "backofhouseoffset", Mdbl(backofhouseoffset))
            SaveSetting(xd, "backofhousedescription", backofhousedescription.Text)
            SaveSetting(xd, "backofhouseinsert", backofhouseinsert.Checked)
            SaveSetting(xd, "backofhousepointstyle", backofhousepointlabelstyle.Text)
            SaveSetting(xd, "backofhouseparallel", backofhouseparallel.Checked)
            SaveSetting(xd, "backofhouseperpendicular", backofhouseperpendicular.Checked)
            SaveSetting(xd, "backofhouseswalegrade", Mdbl(swalegrade))
            SaveSetting(xd, "swaleoffset", Mdbl(swaleoffset))
            SaveSetting(xd, "swaledescription", swaledescription.Text)
            SaveSetting(xd, "swaleinsert", swaleinsert.Checked)
            SaveSetting(xd, "swalepointstyle", swalepointlabelstyle.Text)
            SaveSetting(xd, "swaleparallel", swaleparallel.Checked)
            SaveSetting(xd, "swaleperpendicular", swaleperpendicular.Checked)
            SaveSetting(xd, "swalerearproperytgrade", Mdbl(rearpropertygrade))
            SaveSetting(xd, "rearpropertydescription", rearpropertydescription.Text)
            SaveSetting(xd, "rearpropertyelevationedit", rearpropertyelevationedit.Checked)
            ' Saving rewrites the whole document, including any entries that were already in the
            ' file and not touched here.
            xd.Save(saveFileDialog1.FileName)
        End If


    End Sub

    ''' <summary>
    ''' Sets one appSettings entry by key: it updates the value attribute if an "add" element with
    ''' that key exists, and otherwise appends a new one. If the appSettings element is missing it
    ''' is created under configuration first.
    ''' </summary>
    Private Sub SaveSetting(ByVal xd As Xml.XmlDocument, ByVal key As String, ByVal value As String)
        Dim attributeNode As Xml.XmlNode
        Dim settingnode As Xml.XmlElement

        ' The key is pasted between double quotes in the XPath expression. Every caller here
        ' passes a fixed literal with no quote characters, which keeps the expression valid.
        settingnode = xd.DocumentElement.SelectSingleNode("/configuration/appSettings/add[@key=""" & key & """]")
        If Not settingnode Is Nothing Then
            ' Only the value attribute of the first matching entry is changed. Any duplicates
            ' further down the file stay as they are.
            settingnode.Attributes.GetNamedItem("value").Value = value
        Else
            ' New entries go at the end of appSettings, after any entries already there.
            settingnode = xd.CreateElement("add")
            settingnode.SetAttribute("key", key)
            settingnode.SetAttribute("value", value)
            attributeNode = xd.DocumentElement.SelectSingleNode("/configuration/appSettings")
            If Not attributeNode Is Nothing Then
                attributeNode.AppendChild(settingnode)
            Else
                ' When there is no root configuration element the select returns Nothing and
                ' AppendChild fails. That failure surfaces as the "Could not set value" exception,
                ' with the cause attached as its inner exception.
                Try
                    attributeNode = xd.DocumentElement.SelectSingleNode("/configuration")
                    attributeNode.AppendChild(xd.CreateElement("appSettings"))
                    attributeNode = xd.DocumentElement.SelectSingleNode("/configuration/appSettings")
                    attributeNode.AppendChild(settingnode)
                Catch ex As Exception
                    Throw New Exception("Could not set value", ex)
                End Try

            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the keys SaveSettings wrote back into the controls. The flag is set while loading, so
    ''' checkbox changes here only update visibility; the
    ''' gutteroffset_Leave call at the end makes one pass over the finished values. A key missing
    ''' from the file gives Nothing: a text box then shows empty, and MBool throws.
    ''' </summary>
    Public Sub ReadSettings()
        Dim xd As New Xml.XmlDocument
        Dim openFileDialog1 As New OpenFileDialog()
        openFileDialog1.InitialDirectory = ""
        openFileDialog1.Filter = "xml files (*.xml)|*.xml|All files (*.*)|*.*"
        openFileDialog1.DefaultExt = ".xml"
        openFileDialog1.FilterIndex = 1
        openFileDialog1.RestoreDirectory = True
        If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            xd.Load(openFileDialog1.FileName)
            ' The caller's flag value is saved so that the Finally block restores it rather than
            ' forcing it to False.
            Dim co As Boolean = InProcess
            InProcess = True
            Try
            clPointStyle.Text = ReadSetting(xd, "pointlabelstyle")
            clroadoffset.Text = ReadSetting(xd, "clroadoffset")
            clroaddescription.Text = ReadSetting(xd, "clroaddescription")
            clroadinsert.Checked = MBool(ReadSetting(xd, "clroadinsert"))
            clroadpointlabelstyle.Text = ReadSetting(xd, "clroadpointstyle")
            clroadparallel.Checked = MBool(ReadSetting(xd, "clroadparallel"))
            clroadperpendicular.Checked = MBool(ReadSetting(xd, "clroadperpendicular"))
            guttergrade.Text = ReadSetting(xd, "clroadguttergrade")
            gutteroffset.Text = ReadSetting(xd, "gutteroffset")
            gutterdescription.Text = ReadSetting(xd, "gutterdescription")
            gutterinsert.Checked = MBool(ReadSetting(xd, "gutterinsert"))
            gutterpointlabelstyle.Text = ReadSetting(xd, "gutterpointstyle")
            gutterparallel.Checked = MBool(ReadSetting(xd, "gutterparallel"))
            gutterperpendicular.Checked = MBool(ReadSetting(xd, "gutterperpendicular"))
            topofcurbgrade.Text = ReadSetting(xd, "guttertopofcurbgrade")
            topofcurboffset.Text = ReadSetting(xd, "topofcurboffset")
            topofcurbdescription.Text = ReadSetting(xd, "topofcurbdescription")
            topofcurbinsert.Checked = MBool(ReadSetting(xd, "topofcurbinsert"))
            topofcurbpointlabelstyle.Text = ReadSetting(xd, "topofcurbpointstyle")
            topofcurbparallel.Checked = MBool(ReadSetting(xd, "topofcurbparallel"))
            topofcurbperpendicular.Checked = MBool(ReadSetting(xd, "topofcurbperpendicular"))
            frontpropertygrade.Text = ReadSetting(xd, "topofcurbfrontpropertygrade")
            frontofhousegrade.Text = ReadSetting(xd, "frontpropertyfrontofhousegrade")
            frontofhouseoffset.Text = ReadSetting(xd, "frontofhouseoffset")
            frontofhousedescription.Text = ReadSetting(xd, "frontofhousedescription")
            frontofhouseinsert.Checked = MBool(ReadSetting(xd, "frontofhouseinsert"))
            frontofhousepointlabelstyle.Text = ReadSetting(xd, "frontofhousepointstyle")
            frontofhouseparallel.Checked = MBool(ReadSetting(xd, "frontofhouseparallel"))
            frontofhouseperpendicular.Checked = MBool(ReadSetting(xd, "frontofhouseperpendicular"))
            backofhousegrade.Text = ReadSetting(xd, "frontofhousebackofhousegrade")
            backofhouseoffset.Text = ReadSetting(xd, "backofhouseoffset")
            backofhousedescription.Text = ReadSetting(xd, "backofhousedescription")
            backofhouseinsert.Checked = ReadSetting(xd, "backofhouseinsert")
            backofhousepointlabelstyle.Text = ReadSetting(xd, "backofhousepointstyle")
            backofhouseparallel.Checked = ReadSetting(xd, "backofhouseparallel")
            backofhouseperpendicular.Checked = ReadSetting(xd, "backofhouseperpendicular")
            swalegrade.Text = ReadSetting(xd, "backofhouseswalegrade")
            swaleoffset.Text = ReadSetting(xd, "swaleoffset")
            swaledescription.Text = ReadSetting(xd, "swaledescription")
            swaleinsert.Checked = MBool(ReadSetting(xd, "swaleinsert"))
            swalepointlabelstyle.Text = ReadSetting(xd, "swalepointstyle")
            swaleparallel.Checked = MBool(ReadSetting(xd, "swaleparallel"))
            swaleperpendicular.Checked = MBool(ReadSetting(xd, "swaleperpendicular"))
            rearpropertygrade.Text = ReadSetting(xd, "swalerearproperytgrade")
            rearpropertydescription.Text = ReadSetting(xd, "rearpropertydescription")
            rearpropertyelevationedit.Checked = MBool(ReadSetting(xd, "rearpropertyelevationedit"))
            Finally
                InProcess = co
            End Try
            ' The file holds no absolutes, so the offset clipping in this pass uses the front and
            ' rear property absolutes already on the form.
            gutteroffset_Leave(Nothing, Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Looks up one appSettings entry by key and returns its value attribute. It returns Nothing
    ''' when no entry with that key exists.
    ''' </summary>
    Public Function ReadSetting(ByVal xd As Xml.XmlDocument, ByVal key As String) As String
        Dim attributeNode As Xml.XmlNode
        attributeNode = xd.DocumentElement.SelectSingleNode("/configuration/appSettings/add[@key=""" & key & """]")
        If Not attributeNode Is Nothing Then Return attributeNode.Attributes.GetNamedItem("value").Value
        Return Nothing
    End Function
    Private Sub UpdateDeltaAndGrade()

    End Sub
    ''' <summary>
    ''' Reads the text of a Label or TextBox as a Double, and treats an empty text as 0. For any
    ''' other control type sT stays Nothing, which VB counts as equal to "", so the result is 0.
    ''' </summary>
    Private Function Mdbl(ByVal field As System.Windows.Forms.Control) As Double
        Dim sT As String
        If TypeOf field Is Label Then sT = CType(field, Label).Text
        If TypeOf field Is TextBox Then sT = CType(field, TextBox).Text
        If sT = "" Then
            Return 0.0
        Else
            ' CType parses with the current culture and throws InvalidCastException on text that
            ' is not a number, for example "12ft".
            Return CType(sT, Double)

        End If
    End Function
    ''' <summary>
    ''' Rounds to two decimals with Math.Round's default midpoint-to-even rule, so 0.125 gives
    ''' "0.12", then converts to text with the current culture. Every computed value shown on the
    ''' form goes through here.
    ''' </summary>
    Private Function Mstr(ByVal field As Double) As String
        Return CType(Math.Round(field, 2), String)

    End Function
    ''' <summary>
    ''' Returns True only for "true" in any letter case; anything else, including an empty string,
    ''' gives False, and so does Nothing.
    ''' </summary>
    Private Function MBool(ByVal field As String) As Boolean
        Dim R As Boolean
        If field IsNot Nothing AndAlso field.ToUpper = "TRUE" Then
            R = True
        Else
            R = False
        End If
        Return R
    End Function
    ''' <summary>
    ''' Fits the offsets into two spans. From the centerline at 0 up to the front property absolute,
    ''' the gutter and top of curb offsets are clipped so they do not pass it, and the front
    ''' property offset takes what is left. From the front property up to the rear property
    ''' absolute, the front of house, back of house and swale offsets are clipped the same way, and
    ''' the rear property offset takes the rest. Each inserted row's absolute is set to the running
    ''' total. Example: front absolute 20, gutter offset 2 and top of curb offset 25 give a gutter
    ''' absolute of 2 and a top of curb offset cut to 18, leaving a front property offset of 0.
    ''' </summary>
    Private Sub ValidateOffsets()
        Dim co As Boolean = InProcess
        InProcess = True
        Dim abs As Double = Mdbl(frontpropertyabsolute)
        Dim off1 As Double = 0.0
        ' The centerline is the origin of every absolute, so its offset and absolute are reset to
        ' 0 on every pass.
        clroadoffset.Text = 0
        clroadabsolute.Text = 0
        ' Unchecked rows are skipped entirely, and their text boxes keep whatever they last held.
        If gutterinsert.Checked Then
            If off1 + Mdbl(gutteroffset) > abs Then gutteroffset.Text = Mstr(abs - off1)
            gutterabsolute.Text = Mstr(off1 + Mdbl(gutteroffset))
            ' The running total is read back from the rounded text, so later rows build on the
            ' same two-decimal value the user sees.
            off1 = Mdbl(gutterabsolute)
        Else

        End If
        If topofcurbinsert.Checked Then
            If off1 + Mdbl(topofcurboffset) > abs Then topofcurboffset.Text = Mstr(abs - off1)
            topofcurbabsolute.Text = Mstr(off1 + Mdbl(topofcurboffset))
            off1 = Mdbl(topofcurbabsolute)
        Else

        End If
        ' The front property closes the first span: its offset is the distance left after the
        ' inserted rows, 20 - 2.5 = 17.5 when the gutter is at 2 and the top of curb at 2.5.
        frontpropertyoffset.Text = Mstr(abs - off1)
        off1 = abs
        ' The second span starts at the front property absolute and is capped by the rear property
        ' absolute. Example: front 20, rear 100, with front of house 15, back of house 50 and
        ' swale 40 gives absolutes of 35 and 85, then a swale offset cut to 15 at 100.
        abs = Mdbl(rearpropertyabsolute)
        If frontofhouseinsert.Checked Then
            If off1 + Mdbl(frontofhouseoffset) > abs Then frontofhouseoffset.Text = Mstr(abs - off1)
            frontofhouseabsolute.Text = Mstr(off1 + Mdbl(frontofhouseoffset))
            off1 = Mdbl(frontofhouseabsolute)
        Else

        End If
        If backofhouseinsert.Checked Then
            If off1 + Mdbl(backofhouseoffset) > abs Then backofhouseoffset.Text = Mstr(abs - off1)
            backofhouseabsolute.Text = Mstr(off1 + Mdbl(backofhouseoffset))
            off1 = Mdbl(backofhouseabsolute)
        Else

        End If
        If swaleinsert.Checked Then
            If off1 + Mdbl(swaleoffset) > abs Then swaleoffset.Text = Mstr(abs - off1)
            swaleabsolute.Text = Mstr(off1 + Mdbl(swaleoffset))
            off1 = Mdbl(swaleabsolute)
        Else

        End If
        ' The rear property offset takes the rest of the second span, which is 0 in that example.
        rearpropertyoffset.Text = Mstr(abs - off1)
        off1 = abs
        InProcess = co
    End Sub
    ''' <summary>
    ''' Works backwards from ValidateOffsets: each inserted row's offset becomes its absolute minus
    ''' the absolute of the previous inserted row. The insert handlers call it first, so toggling a
    ''' row keeps the other rows where they were and only moves offsets. Example: with the gutter
    ''' unchecked and the top of curb absolute at 2.5, the top of curb offset becomes 2.5 measured
    ''' from the centerline.
    ''' </summary>
    Private Sub RecalcOffsetsfromAbsolutes()
        Dim off1, off2 As Double
        ' Starts from the centerline absolute, which ValidateOffsets keeps at 0.
        off1 = Mdbl(clroadabsolute)
        If gutterinsert.Checked Then
            off2 = Mdbl(gutterabsolute)
            gutteroffset.Text = Mstr(off2 - off1)
            off1 = off2
        Else

        End If
        If topofcurbinsert.Checked Then
            off2 = Mdbl(topofcurbabsolute)
            topofcurboffset.Text = Mstr(off2 - off1)
            off1 = off2
        Else

        End If
        ' The front property has no insert flag, so it is always part of the chain, and the rows
        ' after it measure from its absolute.
        off2 = Mdbl(frontpropertyabsolute)
        frontpropertyoffset.Text = Mstr(off2 - off1)
        off1 = off2

        If frontofhouseinsert.Checked Then
            off2 = Mdbl(frontofhouseabsolute)
            frontofhouseoffset.Text = Mstr(off2 - off1)
            off1 = off2

        Else

        End If
        If backofhouseinsert.Checked Then
            off2 = Mdbl(backofhouseabsolute)
            backofhouseoffset.Text = Mstr(off2 - off1)
            off1 = off2

        Else

        End If
        If swaleinsert.Checked Then
            off2 = Mdbl(swaleabsolute)
            swaleoffset.Text = Mstr(off2 - off1)
            off1 = off2
        Else

        End If
        ' The rear property offset is measured from the last inserted row before it, or from the
        ' front property when none is checked.
        off2 = Mdbl(rearpropertyabsolute)
        rearpropertyoffset.Text = Mstr(off2 - off1)
        off1 = off2
    End Sub
    ''' <summary>
    ''' Carries elevations from the centerline outward. Each inserted row adds delta = offset *
    ''' grade / 100 to the running elevation and shows the rounded delta and elevation. The running
    ''' total itself is not rounded, so displayed elevations can differ from the sum of displayed
    ''' deltas in the last digit. The front property row is always applied.
    ''' </summary>
    Private Sub RecalculateElevationsFromGrades()
        Dim co As Boolean = InProcess
        InProcess = True
        Dim offset, grade, delta, elevation As Double
        ' The centerline elevation is the fixed start of the chain, and none of the recalculation
        ' routines change it.
        elevation = Mdbl(clroadelevation)
        If gutterinsert.Checked Then
            offset = Mdbl(gutteroffset)
            grade = Mdbl(guttergrade)
            ' Grades are percentages: offset 12 at grade -2 gives delta -0.24, so an elevation of
            ' 100 becomes 99.76.
            delta = offset * (grade / 100.0)
            elevation = elevation + delta
            gutterdelta.Text = Mstr(delta)
            gutterelevation.Text = Mstr(elevation)
        Else
        End If
        If topofcurbinsert.Checked Then
            offset = Mdbl(topofcurboffset)
            grade = Mdbl(topofcurbgrade)
            delta = offset * (grade / 100.0)
            elevation = elevation + delta
            topofcurbdelta.Text = Mstr(delta)
            topofcurbelevation.Text = Mstr(elevation)
        Else
        End If
        ' Applied whether or not any earlier rows are inserted. Offset 10 at grade 2 adds 0.2,
        ' taking 99.76 to 99.96.
        offset = Mdbl(frontpropertyoffset)
        grade = Mdbl(frontpropertygrade)
        delta = offset * (grade / 100.0)
        elevation = elevation + delta
        frontpropertydelta.Text = Mstr(delta)
        frontpropertyelevation.Text = Mstr(elevation)
        If frontofhouseinsert.Checked Then
            offset = Mdbl(frontofhouseoffset)
            grade = Mdbl(frontofhousegrade)
            delta = offset * (grade / 100.0)
            elevation = elevation + delta
            frontofhousedelta.Text = Mstr(delta)
            frontofhouseelevation.Text = Mstr(elevation)
        Else
        End If
        If backofhouseinsert.Checked Then
            grade = Mdbl(backofhousegrade)
            offset = Mdbl(backofhouseoffset)
            delta = offset * (grade / 100.0)
            elevation = elevation + delta
            backofhousedelta.Text = Mstr(delta)
            backofhouseelevation.Text = Mstr(elevation)
        Else
        End If
        If swaleinsert.Checked Then
            grade = Mdbl(swalegrade)
            offset = Mdbl(swaleoffset)
            delta = offset * (grade / 100.0)
            elevation = elevation + delta
            swaledelta.Text = Mstr(delta)
            swaleelevation.Text = Mstr(elevation)
        Else
        End If
        ' When checked, the rear property is computed like the other rows. When unchecked, its
        ' typed elevation is kept and the grade is worked out from it.
        If rearpropertyelevationedit.Checked Then
            grade = Mdbl(rearpropertygrade)
            offset = Mdbl(rearpropertyoffset)
            delta = offset * (grade / 100.0)
            elevation = elevation + delta
            rearpropertydelta.Text = Mstr(delta)
            rearpropertyelevation.Text = Mstr(elevation)
        Else
            'e.g. elevation is given and grade and delta need to be calculated
            Dim prevelevation As Double = elevation
            elevation = Mdbl(rearpropertyelevation)
            offset = Mdbl(rearpropertyoffset)
            delta = elevation - prevelevation
            ' A zero or negative offset gives grade 0 instead of dividing by it. For example,
            ' previous elevation 99.96, rear elevation 101.46 and offset 50 give delta 1.5 and
            ' grade 3.
            If offset > 0 Then
                grade = (delta / offset) * 100
            Else
                grade = 0
            End If
            rearpropertydelta.Text = Mstr(delta)
            rearpropertygrade.Text = Mstr(grade)
        End If
        InProcess = co
    End Sub
    ''' <summary>
    ''' Turns a typed gutter delta into a grade in percent (delta / offset * 100), then reruns the
    ''' chain. The delta shown afterwards is recomputed from the rounded grade.
    ''' </summary>
    Private Sub clroadgutterdelta_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gutterdelta.Leave

        ' Skipped while a bulk update is running. The elevation handlers call this directly, so
        ' during such an update they change only the delta text.
        If InProcess Then Exit Sub
        Dim delta, offset, grade As Double
        delta = Mdbl(gutterdelta)
        offset = Mdbl(gutteroffset)
        ' A zero or negative offset leaves the grade at 0, so the next recalculation resets the
        ' delta to 0.
        If offset > 0 Then
            grade = delta / offset
        Else
            grade = 0
        End If
        grade = grade * 100.0
        guttergrade.Text = Mstr(grade)
        ' Rounding shows up here: delta 0.1 over offset 3 gives grade 3.33, which is recomputed as
        ' 0.0999 and shown as "0.1".
        RecalculateElevationsFromGrades()
    End Sub

    ''' <summary>
    ''' Same conversion for the top of curb: delta 0.5 over offset 0.5 gives grade 100.
    ''' </summary>
    Private Sub guttertopofcurbdelta_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles topofcurbdelta.Leave
        If InProcess Then Exit Sub
        Dim delta, offset, grade As Double
        delta = Mdbl(topofcurbdelta)
        offset = Mdbl(topofcurboffset)
        If offset > 0 Then
            grade = delta / offset
        Else
            grade = 0
        End If
        grade = grade * 100.0
        topofcurbgrade.Text = Mstr(grade)
        RecalculateElevationsFromGrades()
    End Sub

    ''' <summary>
    ''' Same conversion for the front property row, using its own offset, which ValidateOffsets
    ''' derives.
    ''' </summary>
    Private Sub topofcurbfrontpropertydelta_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles frontpropertydelta.Leave
        If InProcess Then Exit Sub
        Dim delta, offset, grade As Double
        delta = Mdbl(frontpropertydelta)
        offset = Mdbl(frontpropertyoffset)
        If offset > 0 Then
            grade = delta / offset
        Else
            grade = 0
        End If
        grade = grade * 100.0
        frontpropertygrade.Text = Mstr(grade)
        RecalculateElevationsFromGrades()
    End Sub

    ''' <summary>
    ''' Same conversion for the front of house row.
    ''' </summary>
    Private Sub frontpropertyfrontofhousedelta_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles frontofhousedelta.Leave
        If InProcess Then Exit Sub
        Dim delta, offset, grade As Double
        delta = Mdbl(frontofhousedelta)
        offset = Mdbl(frontofhouseoffset)
        If offset > 0 Then
            grade = delta / offset
        Else
            grade = 0
        End If
        grade = grade * 100.0
        frontofhousegrade.Text = Mstr(grade)
        RecalculateElevationsFromGrades()
    End Sub

    ''' <summary>
    ''' Same conversion for the back of house row.
    ''' </summary>
    Private Sub frontofhousebackofhousedelta_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles backofhousedelta.Leave
        If InProcess Then Exit Sub
        Dim delta, offset, grade As Double
        delta = Mdbl(backofhousedelta)
        offset = Mdbl(backofhouseoffset)
        If offset > 0 Then
            grade = delta / offset
        Else
            grade = 0
        End If
        grade = grade * 100.0
        backofhousegrade.Text = Mstr(grade)
        RecalculateElevationsFromGrades()
    End Sub

    ''' <summary>
    ''' Same conversion for the swale row.
    ''' </summary>
    Private Sub backofhouseswaledelta_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles swaledelta.Leave
        If InProcess Then Exit Sub
        Dim delta, offset, grade As Double
        delta = Mdbl(swaledelta)
        offset = Mdbl(swaleoffset)
        If offset > 0 Then
            grade = delta / offset
        Else
            grade = 0
        End If
        grade = grade * 100.0
        swalegrade.Text = Mstr(grade)
        RecalculateElevationsFromGrades()
    End Sub

    ''' <summary>
    ''' Sets the rear grade from the typed delta. When the rear edit box is unchecked, the
    ''' recalculation that follows derives the grade again from the rear elevation.
    ''' </summary>
    Private Sub swalerearpropertydelta_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rearpropertydelta.Leave
        If InProcess Then Exit Sub
        Dim delta, offset, grade As Double
        delta = Mdbl(rearpropertydelta)
        offset = Mdbl(rearpropertyoffset)
        If offset > 0 Then
            grade = delta / offset
        Else
            grade = 0
        End If
        grade = grade * 100.0
        rearpropertygrade.Text = Mstr(grade)
        RecalculateElevationsFromGrades()
    End Sub

    ''' <summary>
    ''' A typed grade needs no conversion of its own, and the full recalculation turns it into a
    ''' delta and elevations for this row and every row after it.
    ''' </summary>
    Private Sub clroadguttergrade_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles guttergrade.Leave
        If InProcess Then Exit Sub
        RecalculateElevationsFromGrades()
    End Sub

    Private Sub guttertopofcurbgrade_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles topofcurbgrade.Leave
        If InProcess Then Exit Sub
        RecalculateElevationsFromGrades()
    End Sub

    Private Sub topofcurbfrontpropertygrade_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles frontpropertygrade.Leave
        If InProcess Then Exit Sub
        RecalculateElevationsFromGrades()
    End Sub

    Private Sub frontpropertyfrontofhousegrade_leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles frontofhousegrade.Leave
        If InProcess Then Exit Sub
        RecalculateElevationsFromGrades()
    End Sub

    Private Sub frontofhousebackofhousegrade_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles backofhousegrade.Leave
        If InProcess Then Exit Sub
        RecalculateElevationsFromGrades()
    End Sub

    Private Sub backofhouseswalegrade_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles swalegrade.Leave
        If InProcess Then Exit Sub
        RecalculateElevationsFromGrades()
    End Sub

    Private Sub swalerearpropertygrade_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rearpropertygrade.Leave
        If InProcess Then Exit Sub
        RecalculateElevationsFromGrades()
    End Sub

    ''' <summary>
    ''' Not guarded by InProcess, so it also runs while LoadData or ReadSettings set the box,
    ''' keeping the enabled state in step with the loaded value.
    ''' </summary>
    Private Sub rearpropertyelevationedit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rearpropertyelevationedit.CheckedChanged
        rearpropertyelevation.Enabled = rearpropertyelevationedit.Checked
        rearpropertydescription.Visible = rearpropertyelevationedit.Checked
        Handle_Enable_Of_Last_Delta_and_Grade()
    End Sub
    ''' <summary>
    ''' The rear delta and grade boxes are enabled exactly when the rear edit box is checked.
    ''' </summary>
    Private Sub Handle_Enable_Of_Last_Delta_and_Grade()
        rearpropertydelta.Enabled = rearpropertyelevationedit.Checked
        rearpropertygrade.Enabled = rearpropertyelevationedit.Checked
    End Sub

    ''' <summary>
    ''' The offsets are fitted first so that the elevations are computed from the clipped values.
    ''' These handlers ignore InProcess because both routines raise and restore it themselves.
    ''' </summary>
    Private Sub gutteroffset_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gutteroffset.Leave
        ValidateOffsets()
        RecalculateElevationsFromGrades()
    End Sub
    Private Sub topofcurboffset_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles topofcurboffset.Leave
        ValidateOffsets()
        RecalculateElevationsFromGrades()
    End Sub
    Private Sub frontofhouseoffset_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles frontofhouseoffset.Leave
        ValidateOffsets()
        RecalculateElevationsFromGrades()
    End Sub
    Private Sub backofhouseoffset_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles backofhouseoffset.Leave
        ValidateOffsets()
        RecalculateElevationsFromGrades()
    End Sub
    Private Sub swaleoffset_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles swaleoffset.Leave
        ValidateOffsets()
        RecalculateElevationsFromGrades()
    End Sub
    ''' <summary>
    ''' Visibility follows the checkbox even during a load. The centerline row is not used by the
    ''' offset or elevation chain, but the handler still reruns all three passes.
    ''' </summary>
    Private Sub clroadinsert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clroadinsert.CheckedChanged
        clroaddescription.Visible = clroadinsert.Checked
        clroadperpendicular.Visible = clroadinsert.Checked
        clroadparallel.Visible = clroadinsert.Checked
        clroadabsolute.Visible = clroadinsert.Checked
        If InProcess Then Exit Sub
        RecalcOffsetsfromAbsolutes()
        ValidateOffsets()
        RecalculateElevationsFromGrades()
    End Sub

    ''' <summary>
    ''' Hides or shows every gutter control together with the checkbox, even while InProcess is
    ''' raised.
    ''' </summary>
    Private Sub gutterinsert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gutterinsert.CheckedChanged
        gutteroffset.Visible = gutterinsert.Checked
        gutterdelta.Visible = gutterinsert.Checked
        guttergrade.Visible = gutterinsert.Checked
        gutterelevation.Visible = gutterinsert.Checked
        gutterdescription.Visible = gutterinsert.Checked
        gutterparallel.Visible = gutterinsert.Checked
        gutterperpendicular.Visible = gutterinsert.Checked
        gutterabsolute.Visible = gutterinsert.Checked
        If InProcess Then Exit Sub
        ' Order matters: offsets are first rebuilt from the absolutes the rows already hold, then
        ' clipped to the property lines, and only then are elevations recomputed.
        RecalcOffsetsfromAbsolutes()
        ValidateOffsets()
        RecalculateElevationsFromGrades()

    End Sub

    Private Sub topofcurbinsert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles topofcurbinsert.CheckedChanged
        topofcurboffset.Visible = topofcurbinsert.Checked
        topofcurbdelta.Visible = topofcurbinsert.Checked
        topofcurbgrade.Visible = topofcurbinsert.Checked
        topofcurbelevation.Visible = topofcurbinsert.Checked
        topofcurbdescription.Visible = topofcurbinsert.Checked
        topofcurbparallel.Visible = topofcurbinsert.Checked
        topofcurbperpendicular.Visible = topofcurbinsert.Checked
        topofcurbabsolute.Visible = topofcurbinsert.Checked
        If InProcess Then Exit Sub
        RecalcOffsetsfromAbsolutes()
        ValidateOffsets()
        RecalculateElevationsFromGrades()

    End Sub

    Private Sub frontofhouseinsert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles frontofhouseinsert.CheckedChanged
        frontofhouseoffset.Visible = frontofhouseinsert.Checked
        frontofhousedelta.Visible = frontofhouseinsert.Checked
        frontofhousegrade.Visible = frontofhouseinsert.Checked
        frontofhouseelevation.Visible = frontofhouseinsert.Checked
        frontofhousedescription.Visible = frontofhouseinsert.Checked
        frontofhouseparallel.Visible = frontofhouseinsert.Checked
        frontofhouseperpendicular.Visible = frontofhouseinsert.Checked
        frontofhouseabsolute.Visible = frontofhouseinsert.Checked
        If InProcess Then Exit Sub
        RecalcOffsetsfromAbsolutes()
        ValidateOffsets()
        RecalculateElevationsFromGrades()
        ' Reapplies the rear delta and grade enabled state from the rear edit box after the chain
        ' changes.
        Handle_Enable_Of_Last_Delta_and_Grade()
    End Sub

    Private Sub backofhouseinsert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles backofhouseinsert.CheckedChanged
        backofhouseoffset.Visible = backofhouseinsert.Checked
        backofhousedelta.Visible = backofhouseinsert.Checked
        backofhousegrade.Visible = backofhouseinsert.Checked
        backofhouseelevation.Visible = backofhouseinsert.Checked
        backofhousedescription.Visible = backofhouseinsert.Checked
        backofhouseparallel.Visible = backofhouseinsert.Checked
        backofhouseperpendicular.Visible = backofhouseinsert.Checked
        backofhouseabsolute.Visible = backofhouseinsert.Checked
        If InProcess Then Exit Sub
        RecalcOffsetsfromAbsolutes()
        ValidateOffsets()
        RecalculateElevationsFromGrades()
        Handle_Enable_Of_Last_Delta_and_Grade()

    End Sub

    Private Sub swaleinsert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles swaleinsert.CheckedChanged
        swaleoffset.Visible = swaleinsert.Checked
        swaledelta.Visible = swaleinsert.Checked
        swalegrade.Visible = swaleinsert.Checked
        swaleelevation.Visible = swaleinsert.Checked
        swaledescription.Visible = swaleinsert.Checked
        swaleparallel.Visible = swaleinsert.Checked
        swaleperpendicular.Visible = swaleinsert.Checked
        swaleabsolute.Visible = swaleinsert.Checked
        If InProcess Then Exit Sub
        RecalcOffsetsfromAbsolutes()
        ValidateOffsets()
        RecalculateElevationsFromGrades()
        Handle_Enable_Of_Last_Delta_and_Grade()

    End Sub
    'Elevation event handlers that recalc the delta and trigger a grade recalc
    Private Sub gutterelevation_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gutterelevation.Leave
        ' The gutter's only predecessor is the centerline. For example, centerline 100 and gutter
        ' 99.76 give delta -0.24, which the delta handler turns into a grade.
        Dim elevation As Double = Mdbl(gutterelevation)
        Dim prevelevation As Double = Mdbl(clroadelevation)
        Dim delta As Double = elevation - prevelevation
        gutterdelta.Text = Mstr(delta)
        clroadgutterdelta_Leave(Nothing, Nothing)
    End Sub

    Private Sub topofcurbelevation_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles topofcurbelevation.Leave
        Dim elevation As Double = Mdbl(topofcurbelevation)
        ' The delta is measured from the nearest earlier inserted row, which mirrors the order
        ' RecalculateElevationsFromGrades walks.
        Dim prevelevation As Double
        If gutterinsert.Checked Then
            prevelevation = Mdbl(gutterelevation)
        Else
            prevelevation = Mdbl(clroadelevation)
        End If
        Dim delta As Double = elevation - prevelevation
        topofcurbdelta.Text = Mstr(delta)
        guttertopofcurbdelta_Leave(Nothing, Nothing)
    End Sub

    Private Sub frontpropertyelevation_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles frontpropertyelevation.Leave
        Dim elevation As Double = Mdbl(frontpropertyelevation)
        Dim prevelevation As Double
        ' Falls back from top of curb to gutter to centerline, using whichever is the closest row
        ' still inserted.
        If topofcurbinsert.Checked Then
            prevelevation = Mdbl(topofcurbelevation)
        ElseIf gutterinsert.Checked Then
            prevelevation = Mdbl(gutterelevation)
        Else
            prevelevation = Mdbl(clroadelevation)
        End If
        Dim delta As Double = elevation - prevelevation
        frontpropertydelta.Text = Mstr(delta)
        topofcurbfrontpropertydelta_Leave(Nothing, Nothing)
    End Sub

    Private Sub frontofhouseelevation_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles frontofhouseelevation.Leave
        Dim elevation As Double = Mdbl(frontofhouseelevation)
        ' The front property is always in the chain, so it is the only predecessor the front of
        ' house needs.
        Dim prevelevation As Double = Mdbl(frontpropertyelevation)
        Dim delta As Double = elevation - prevelevation
        frontofhousedelta.Text = Mstr(delta)
        frontpropertyfrontofhousedelta_Leave(Nothing, Nothing)
    End Sub
    Private Sub backofhouseelevation_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles backofhouseelevation.Leave
        Dim elevation As Double = Mdbl(backofhouseelevation)
        Dim prevelevation As Double
        ' When the front of house is not inserted, the back of house delta is measured from the
        ' front property.
        If frontofhouseinsert.Checked Then
            prevelevation = Mdbl(frontofhouseelevation)
        Else
            prevelevation = Mdbl(frontpropertyelevation)
        End If
        Dim delta As Double = elevation - prevelevation
        backofhousedelta.Text = Mstr(delta)
        frontofhousebackofhousedelta_Leave(Nothing, Nothing)
    End Sub

    Private Sub swaleelevation_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles swaleelevation.Leave
        Dim elevation As Double = Mdbl(swaleelevation)
        Dim prevelevation As Double
        ' Checks back of house first, then front of house, then the front property.
        If backofhouseinsert.Checked Then
            prevelevation = Mdbl(backofhouseelevation)
        ElseIf frontofhouseinsert.Checked Then
            prevelevation = Mdbl(frontofhouseelevation)
        Else
            prevelevation = Mdbl(frontpropertyelevation)
        End If
        Dim delta As Double = elevation - prevelevation
        swaledelta.Text = Mstr(delta)
        backofhouseswaledelta_Leave(Nothing, Nothing)
    End Sub

    Private Sub rearpropertyelevation_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rearpropertyelevation.Leave
        Dim elevation As Double = Mdbl(rearpropertyelevation)
        Dim prevelevation As Double
        ' Searches back through the swale, back of house and front of house rows, and uses the
        ' front property when none of them is inserted.
        If swaleinsert.Checked Then
            prevelevation = Mdbl(swaleelevation)
        ElseIf backofhouseinsert.Checked Then
            prevelevation = Mdbl(backofhouseelevation)
        ElseIf frontofhouseinsert.Checked Then
            prevelevation = Mdbl(frontofhouseelevation)
        Else
            prevelevation = Mdbl(frontpropertyelevation)
        End If
        Dim delta As Double = elevation - prevelevation
        rearpropertydelta.Text = Mstr(delta)
        ' When the rear edit box is unchecked, the recalculation keeps the typed rear elevation
        ' and computes delta and grade from it directly.
        swalerearpropertydelta_Leave(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Sets the code that ReturnCode reports before the form closes; the caller reads the result
    ''' after the dialog returns.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        _retcode = "ok"
        Me.Close()
    End Sub
    ''' <summary>
    ''' "cancel" is also the starting value, so Skip reports the same as closing the window.
    ''' </summary>
    Private Sub cmdSkip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSkip.Click
        _retcode = "cancel"
        Me.Close()
    End Sub
    ''' <summary>
    ''' A third outcome, "exit", distinct from OK and cancel, passed on in "returncode".
    ''' </summary>
    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        _retcode = "exit"
        Me.Close()
    End Sub
    ''' <summary>
    ''' Looks for the compiled help file through the host application's file search for the current
    ''' drawing, then opens it at the lot line page. Any exception from the lookup or from showing
    ''' the help is caught and ignored, so a failed lookup simply shows nothing.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database
        db = ceDatabase.GetCurDwg()
        Try
            Dim helpfile As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
            Help.ShowHelp(cmdHelp, helpfile, "lot_line-editor.htm")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Cancelling the file dialog inside SaveSettings leaves nothing written.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        SaveSettings()
    End Sub

    ''' <summary>
    ''' Cancelling the file dialog inside ReadSettings leaves the form unchanged.
    ''' </summary>
    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
        ReadSettings()
    End Sub

    ''' <summary>
    ''' Choosing a centerline label style copies it to the gutter, top of curb, front of house, back
    ''' of house and swale combos. The front and rear property rows have no label style combo, and
    ''' other rows can still be changed one by one afterwards.
    ''' </summary>
    Private Sub clroadpointstyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles clroadpointlabelstyle.SelectedIndexChanged
        gutterpointlabelstyle.Text = clroadpointlabelstyle.Text
        topofcurbpointlabelstyle.Text = clroadpointlabelstyle.Text
        frontofhousepointlabelstyle.Text = clroadpointlabelstyle.Text
        backofhousepointlabelstyle.Text = clroadpointlabelstyle.Text
        swalepointlabelstyle.Text = clroadpointlabelstyle.Text
    End Sub
End Class
