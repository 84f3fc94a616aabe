' Drives a dialog that edits a chain of points across a lot: clroad, gutter, topofcurb,
' frontproperty, frontofhouse, backofhouse, swale and rearproperty, each with an offset, absolute
' position, delta, grade and elevation. LoadData fills the controls from a nested ResultBuffer,
' and the ReturnCode property packs them back into the same group shape, together with the button
' that closed the form. Between those two calls, Leave and CheckedChanged handlers keep the values
' consistent. ValidateOffsets chains absolute positions from offsets, and
' RecalculateElevationsFromGrades chains elevations from grades, each point building on the
' previous inserted one. The InProcess flag mutes the handlers while code writes to controls, and
' presets can be saved to and read from an appSettings-style XML file.
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.Office.Interop
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.VisualBasic.FileIO

Imports Autodesk.AutoCAD.Colors
Imports Autodesk.Civil.DatabaseServices

Imports Autodesk.Civil

Imports System.IO
Imports System.Xml

''' <summary>
''' Every point has controls named by its prefix plus offset, absolute, delta, grade, elevation,
''' description, insert, parallel, perpendicular and pointlabelstyle. frontproperty lacks the
''' insert, description, parallel, perpendicular and style controls. rearproperty has elevationedit
''' in place of insert and also lacks parallel, perpendicular and style. The code reaches every
''' control by name. Adding a point therefore means changing LoadData, ReturnCode, both preset
''' methods, the three chain methods and a set of handlers.
''' </summary>
Public Class frmLotLineDesignerOld

    ''' <summary>
    ''' ReturnCode reads this as the "returncode" entry. It starts as "cancel", so a form closed by
    ''' any means other than the OK or exit buttons reports "cancel". The OK, skip and exit buttons
    ''' set "ok", "cancel" and "exit".
    ''' </summary>
    Public _retcode As String = "cancel"
    ''' <summary>
    ''' Guard raised while code writes to controls. Handlers that test it return early, though
    ''' insert boxes still update visibility, so one recalculation cannot start another. Most
    ''' methods that raise it restore the earlier value afterwards; LoadData sets it back to False.
    ''' </summary>
    Private InProcess As Boolean = False
    ''' <summary>
    ''' These eight handle fields hold what the caller supplied for each point. They are not shown
    ''' or edited on the form, and ReturnCode echoes each one back only when it is not empty.
    ''' </summary>
    Private clHandle As String = ""
    Private GutterHandle As String = ""
    Private TopOfCurbHandle As String = ""
    Private FrontPropertyHandle As String = ""
    Private FrontofHouseHandle As String = ""
    Private BackofHouseHandle As String = ""
    Private SwaleHandle As String = ""
    Private RearPropertyHandle As String = ""

    ''' <summary>
    ''' clroad delta and grade have no controls on the form. LoadData stores them here and
    ''' ReturnCode sends them back unchanged, apart from the two-decimal rounding Mstr applies on
    ''' load.
    ''' </summary>
    Private CLDelta As Double = 0
    Private ClGrade As Double = 0
    ''' <summary>
    ''' frontproperty has no insert check box or description box, so both values pass straight from
    ''' LoadData to ReturnCode. Nothing on the form reads FrontPropertyInsert, and the frontproperty
    ''' step is always part of the offset and elevation chains.
    ''' </summary>
    Private FrontPropertyInsert As Boolean = False
    Private FrontProeprtyDescription As String = ""

    ''' <summary>
    ''' Fills the form from the caller's ResultBuffer, which holds a "pointstyle" entry and one
    ''' named group per point. A group or key that is absent leaves its control at whatever value it
    ''' already had. Numbers pass through Mstr, so 12.3456 shows as 12.35. No recalculation runs
    ''' here or at the end, so the values appear as received until the user edits a field.
    ''' </summary>
    Public Sub LoadData(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)

        InProcess = True

        Dim rb As ResultBuffer
        Dim tmpArgs As ResultBuffer
        ' Each lookup uses only the first item of the group returned by GetGroup.
        tmpArgs = ceResultBuffer.GetGroup(args, "pointstyle")
        If Not tmpArgs Is Nothing Then clPointStyle.Text = tmpArgs.AsArray()(0).Value

        ' The clroad group may carry offset and absolute values. ValidateOffsets later forces both
        ' to 0 on the form the first time it runs.
        tmpArgs = ceResultBuffer.GetGroup(args, "clroad")
        If Not tmpArgs Is Nothing Then
            rb = ceResultBuffer.GetGroup(tmpArgs, "insert")
            If Not rb Is Nothing Then
                ' A flag arrives as the item's type code rather than as a value. One code checks
                ' the box, the other clears it, and any other code leaves the box as it was.
                ' Because InProcess is up, setting the box here only changes which fields are
                ' visible. The same pattern repeats for every flag below.
                If rb.AsArray()(0).TypeCode = 5021 Then
                    clroadinsert.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    clroadinsert.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "offset")
            ' The item's value is an Object and is converted to Double on its way into Mstr, then
            ' the rounded result is converted to text for the box.
            If Not rb Is Nothing Then clroadoffset.Text = Mstr(rb.AsArray()(0).Value)

            rb = ceResultBuffer.GetGroup(tmpArgs, "delta")
            ' Mstr returns a String, which is converted back to Double on assignment. The round
            ' trip leaves CLDelta rounded to two decimals.
            If Not rb Is Nothing Then CLDelta = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "grade")
            If Not rb Is Nothing Then ClGrade = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "elevation")
            If Not rb Is Nothing Then clroadelevation.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "description")
            If Not rb Is Nothing Then clroaddescription.Text = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(tmpArgs, "parallel")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    clroadparallel.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    clroadparallel.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "perpendicular")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    clroadperpendicular.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    clroadperpendicular.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "pointlabelstyle")
            If Not rb Is Nothing Then clroadpointlabelstyle.Text = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(tmpArgs, "absolute")
            If Not rb Is Nothing Then clroadabsolute.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "handle")
            ' Handles are copied as text with no conversion.
            If Not rb Is Nothing Then clHandle = rb.AsArray()(0).Value
        End If

        tmpArgs = ceResultBuffer.GetGroup(args, "gutter")
        If Not tmpArgs Is Nothing Then
            rb = ceResultBuffer.GetGroup(tmpArgs, "insert")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    gutterinsert.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    gutterinsert.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "offset")
            If Not rb Is Nothing Then gutteroffset.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "delta")
            If Not rb Is Nothing Then gutterdelta.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "grade")
            If Not rb Is Nothing Then guttergrade.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "elevation")
            If Not rb Is Nothing Then gutterelevation.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "description")
            If Not rb Is Nothing Then gutterdescription.Text = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(tmpArgs, "parallel")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    gutterparallel.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    gutterparallel.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "perpendicular")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    gutterperpendicular.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    gutterperpendicular.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "pointlabelstyle")
            If Not rb Is Nothing Then gutterpointlabelstyle.Text = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(tmpArgs, "absolute")
            If Not rb Is Nothing Then gutterabsolute.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "handle")
            If Not rb Is Nothing Then GutterHandle = rb.AsArray()(0).Value
        End If


        tmpArgs = ceResultBuffer.GetGroup(args, "topofcurb")
        If Not tmpArgs Is Nothing Then
            rb = ceResultBuffer.GetGroup(tmpArgs, "insert")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    topofcurbinsert.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    topofcurbinsert.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "offset")
            If Not rb Is Nothing Then topofcurboffset.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "delta")
            If Not rb Is Nothing Then topofcurbdelta.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "grade")
            If Not rb Is Nothing Then topofcurbgrade.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "elevation")
            If Not rb Is Nothing Then topofcurbelevation.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "description")
            If Not rb Is Nothing Then topofcurbdescription.Text = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(tmpArgs, "parallel")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    topofcurbparallel.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    topofcurbparallel.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "perpendicular")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    topofcurbperpendicular.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    topofcurbperpendicular.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "pointlabelstyle")
            If Not rb Is Nothing Then topofcurbpointlabelstyle.Text = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(tmpArgs, "absolute")
            If Not rb Is Nothing Then topofcurbabsolute.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "handle")
            If Not rb Is Nothing Then TopOfCurbHandle = rb.AsArray()(0).Value
        End If

        ' frontproperty reads no parallel, perpendicular or pointlabelstyle keys, and its insert
        ' flag and description go into fields rather than controls.
        tmpArgs = ceResultBuffer.GetGroup(args, "frontproperty")
        If Not tmpArgs Is Nothing Then
            rb = ceResultBuffer.GetGroup(tmpArgs, "insert")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    FrontPropertyInsert = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    FrontPropertyInsert = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "offset")
            If Not rb Is Nothing Then frontpropertyoffset.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "delta")
            If Not rb Is Nothing Then frontpropertydelta.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "grade")
            If Not rb Is Nothing Then frontpropertygrade.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "elevation")
            If Not rb Is Nothing Then frontpropertyelevation.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "description")
            If Not rb Is Nothing Then FrontProeprtyDescription = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(tmpArgs, "absolute")
            If Not rb Is Nothing Then frontpropertyabsolute.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "handle")
            If Not rb Is Nothing Then FrontPropertyHandle = rb.AsArray()(0).Value
        End If

        tmpArgs = ceResultBuffer.GetGroup(args, "frontofhouse")
        If Not tmpArgs Is Nothing Then
            rb = ceResultBuffer.GetGroup(tmpArgs, "insert")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    frontofhouseinsert.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    frontofhouseinsert.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "offset")
            If Not rb Is Nothing Then frontofhouseoffset.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "delta")
            If Not rb Is Nothing Then frontofhousedelta.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "grade")
            If Not rb Is Nothing Then frontofhousegrade.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "elevation")
            If Not rb Is Nothing Then frontofhouseelevation.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "description")
            If Not rb Is Nothing Then frontofhousedescription.Text = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(tmpArgs, "parallel")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    frontofhouseparallel.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    frontofhouseparallel.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "perpendicular")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    frontofhouseperpendicular.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    frontofhouseperpendicular.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "pointlabelstyle")
            If Not rb Is Nothing Then frontofhousepointlabelstyle.Text = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(tmpArgs, "absolute")
            If Not rb Is Nothing Then frontofhouseabsolute.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "handle")
            If Not rb Is Nothing Then FrontofHouseHandle = rb.AsArray()(0).Value
        End If

        tmpArgs = ceResultBuffer.GetGroup(args, "backofhouse")
        If Not tmpArgs Is Nothing Then
            rb = ceResultBuffer.GetGroup(tmpArgs, "insert")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    backofhouseinsert.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    backofhouseinsert.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "offset")
            If Not rb Is Nothing Then backofhouseoffset.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "delta")
            If Not rb Is Nothing Then backofhousedelta.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "grade")
            If Not rb Is Nothing Then backofhousegrade.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "elevation")
            If Not rb Is Nothing Then backofhouseelevation.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "description")
            If Not rb Is Nothing Then backofhousedescription.Text = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(tmpArgs, "parallel")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    backofhouseparallel.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    backofhouseparallel.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "perpendicular")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    backofhouseperpendicular.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    backofhouseperpendicular.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "pointlabelstyle")
            If Not rb Is Nothing Then backofhousepointlabelstyle.Text = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(tmpArgs, "absolute")
            If Not rb Is Nothing Then backofhouseabsolute.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "handle")
            If Not rb Is Nothing Then BackofHouseHandle = rb.AsArray()(0).Value

        End If

        tmpArgs = ceResultBuffer.GetGroup(args, "swale")
        If Not tmpArgs Is Nothing Then
            rb = ceResultBuffer.GetGroup(tmpArgs, "insert")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    swaleinsert.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    swaleinsert.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "offset")
            If Not rb Is Nothing Then swaleoffset.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "delta")
            If Not rb Is Nothing Then swaledelta.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "grade")
            If Not rb Is Nothing Then swalegrade.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "elevation")
            If Not rb Is Nothing Then swaleelevation.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "description")
            If Not rb Is Nothing Then swaledescription.Text = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(tmpArgs, "parallel")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    swaleparallel.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    swaleparallel.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "perpendicular")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    swaleperpendicular.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    swaleperpendicular.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "pointlabelstyle")
            If Not rb Is Nothing Then swalepointlabelstyle.Text = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(tmpArgs, "absolute")
            If Not rb Is Nothing Then swaleabsolute.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "handle")
            If Not rb Is Nothing Then SwaleHandle = rb.AsArray()(0).Value

        End If

        tmpArgs = ceResultBuffer.GetGroup(args, "rearproperty")
        If Not tmpArgs Is Nothing Then
            ' rearproperty uses an "edit" key in place of "insert". It sets
            ' rearpropertyelevationedit, which decides in RecalculateElevationsFromGrades whether
            ' the rear elevation is computed from the grade or held fixed. Setting the box here
            ' also runs its CheckedChanged handler, which has no guard check.
            rb = ceResultBuffer.GetGroup(tmpArgs, "edit")
            If Not rb Is Nothing Then
                If rb.AsArray()(0).TypeCode = 5021 Then
                    rearpropertyelevationedit.Checked = True
                ElseIf rb.AsArray()(0).TypeCode = 5019 Then
                    rearpropertyelevationedit.Checked = False
                End If
            End If
            rb = ceResultBuffer.GetGroup(tmpArgs, "offset")
            If Not rb Is Nothing Then rearpropertyoffset.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "delta")
            If Not rb Is Nothing Then rearpropertydelta.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "grade")
            If Not rb Is Nothing Then rearpropertygrade.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "elevation")
            If Not rb Is Nothing Then rearpropertyelevation.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "description")
            If Not rb Is Nothing Then rearpropertydescription.Text = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(tmpArgs, "absolute")
            If Not rb Is Nothing Then rearpropertyabsolute.Text = Mstr(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(tmpArgs, "handle")
            If Not rb Is Nothing Then RearPropertyHandle = rb.AsArray()(0).Value
        End If

        ' Called last, after the style texts were set above, to fill the style lists from the
        ' active drawing.
        LoadPointStyles()

        InProcess = False
    End Sub

    ''' <summary>
    ''' Fills the drop-down lists from the active drawing through the COM interface. Point style
    ''' names go into clPointStyle, sorted by ArrayList.Sort. Point label style names go, unsorted,
    ''' into the six label style lists. Each list is cleared first, so repeated calls do not
    ''' duplicate entries. frontproperty and rearproperty have no label style list.
    ''' </summary>
    Private Sub LoadPointStyles()
        Dim AeccDoc As Autodesk.AECC.Interop.UiLand.AeccDocument
        AeccDoc = ceApp.AeccCOMApp.ActiveDocument

        Dim pslist As New ArrayList
        ' This loop reaches the document through ceApp again instead of through AeccDoc; both read
        ' the active document.
        For Each pt As Autodesk.AECC.Interop.Land.AeccPointStyle In ceApp.AeccCOMApp.ActiveDocument.PointStyles
            pslist.Add(pt.Name)
        Next
        pslist.Sort()

        Dim plslist As New ArrayList
        For Each ls As Autodesk.AECC.Interop.Land.AeccLabelStyle In AeccDoc.PointLabelStyles
            plslist.Add(ls.Name)
        Next

        clroadpointlabelstyle.Items.Clear()
        clroadpointlabelstyle.Items.AddRange(plslist.ToArray)
        gutterpointlabelstyle.Items.Clear()
        gutterpointlabelstyle.Items.AddRange(plslist.ToArray)
        topofcurbpointlabelstyle.Items.Clear()
        topofcurbpointlabelstyle.Items.AddRange(plslist.ToArray)
        frontofhousepointlabelstyle.Items.Clear()
        frontofhousepointlabelstyle.Items.AddRange(plslist.ToArray)
        backofhousepointlabelstyle.Items.Clear()
        backofhousepointlabelstyle.Items.AddRange(plslist.ToArray)
        swalepointlabelstyle.Items.Clear()
        swalepointlabelstyle.Items.AddRange(plslist.ToArray)
        clPointStyle.Items.Clear()
        clPointStyle.Items.AddRange(pslist.ToArray)


    End Sub


    ''' <summary>
    ''' Builds the result handed back to the caller: "returncode" and "pointstyle" at top level,
    ''' then one nested group per point under the same names LoadData reads, so a buffer returned
    ''' here can be passed to LoadData again. Numbers come from Mdbl, so a blank field is sent as 0
    ''' and text that is not a number makes CDbl throw. Values are taken from the boxes as shown,
    ''' with no recalculation.
    ''' </summary>
    Public ReadOnly Property ReturnCode() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Get
            Dim rb As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            ceResultBuffer.AddStringToResult(rb, "returncode", _retcode)
            ceResultBuffer.AddStringToResult(rb, "pointstyle", clPointStyle.Text)

            Dim tmpRb As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            ceResultBuffer.AddDoubleToResult(tmpRb, "offset", Mdbl(clroadoffset))
            ceResultBuffer.AddDoubleToResult(tmpRb, "elevation", Mdbl(clroadelevation))
            ' clroad delta and grade come from the fields filled by LoadData, not from any
            ' control.
            ceResultBuffer.AddDoubleToResult(tmpRb, "delta", CLDelta)
            ceResultBuffer.AddDoubleToResult(tmpRb, "grade", ClGrade)
            ceResultBuffer.AddStringToResult(tmpRb, "description", clroaddescription.Text)
            ceResultBuffer.AddBooleanToResult(tmpRb, "insert", clroadinsert.Checked)
            ceResultBuffer.AddStringToResult(tmpRb, "pointlabelstyle", clroadpointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(tmpRb, "absolute", Mdbl(clroadabsolute))
            ceResultBuffer.AddBooleanToResult(tmpRb, "parallel", clroadparallel.Checked)
            ceResultBuffer.AddBooleanToResult(tmpRb, "perpendicular", clroadperpendicular.Checked)
            ' The key is left out, not sent empty, when LoadData received no handle for this
            ' point.
            If clHandle <> "" Then ceResultBuffer.AddStringToResult(tmpRb, "handle", clHandle)
            ceResultBuffer.AddResultBufferToResult(rb, "clroad", tmpRb)

            tmpRb = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            ceResultBuffer.AddDoubleToResult(tmpRb, "offset", Mdbl(gutteroffset))
            ceResultBuffer.AddDoubleToResult(tmpRb, "elevation", Mdbl(gutterelevation))
            ceResultBuffer.AddStringToResult(tmpRb, "description", gutterdescription.Text)
            ceResultBuffer.AddBooleanToResult(tmpRb, "insert", gutterinsert.Checked)
            ceResultBuffer.AddDoubleToResult(tmpRb, "delta", Mdbl(gutterdelta))
            ceResultBuffer.AddDoubleToResult(tmpRb, "grade", Mdbl(guttergrade))
            ceResultBuffer.AddStringToResult(tmpRb, "pointlabelstyle", gutterpointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(tmpRb, "absolute", Mdbl(gutterabsolute))
            ceResultBuffer.AddBooleanToResult(tmpRb, "parallel", gutterparallel.Checked)
            ceResultBuffer.AddBooleanToResult(tmpRb, "perpendicular", gutterperpendicular.Checked)
            If GutterHandle <> "" Then ceResultBuffer.AddStringToResult(tmpRb, "handle", GutterHandle)
            ceResultBuffer.AddResultBufferToResult(rb, "gutter", tmpRb)

            tmpRb = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            ceResultBuffer.AddDoubleToResult(tmpRb, "offset", Mdbl(topofcurboffset))
            ceResultBuffer.AddDoubleToResult(tmpRb, "elevation", Mdbl(topofcurbelevation))
            ceResultBuffer.AddStringToResult(tmpRb, "description", topofcurbdescription.Text)
            ceResultBuffer.AddBooleanToResult(tmpRb, "insert", topofcurbinsert.Checked)
            ceResultBuffer.AddDoubleToResult(tmpRb, "delta", Mdbl(topofcurbdelta))
            ceResultBuffer.AddDoubleToResult(tmpRb, "grade", Mdbl(topofcurbgrade))
            ceResultBuffer.AddStringToResult(tmpRb, "pointlabelstyle", topofcurbpointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(tmpRb, "absolute", Mdbl(topofcurbabsolute))
            ceResultBuffer.AddBooleanToResult(tmpRb, "parallel", topofcurbparallel.Checked)
            ceResultBuffer.AddBooleanToResult(tmpRb, "perpendicular", topofcurbperpendicular.Checked)
            If TopOfCurbHandle <> "" Then ceResultBuffer.AddStringToResult(tmpRb, "handle", TopOfCurbHandle)
            ceResultBuffer.AddResultBufferToResult(rb, "topofcurb", tmpRb)

            ' frontproperty sends its stored insert flag and description, an empty
            ' pointlabelstyle, and no parallel or perpendicular keys.
            tmpRb = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            ceResultBuffer.AddDoubleToResult(tmpRb, "offset", Mdbl(frontpropertyoffset))
            ceResultBuffer.AddDoubleToResult(tmpRb, "elevation", Mdbl(frontpropertyelevation))
            ceResultBuffer.AddStringToResult(tmpRb, "description", FrontProeprtyDescription)
            ceResultBuffer.AddBooleanToResult(tmpRb, "insert", FrontPropertyInsert)
            ceResultBuffer.AddDoubleToResult(tmpRb, "delta", Mdbl(frontpropertydelta))
            ceResultBuffer.AddDoubleToResult(tmpRb, "grade", Mdbl(frontpropertygrade))
            ceResultBuffer.AddStringToResult(tmpRb, "pointlabelstyle", "")
            ceResultBuffer.AddDoubleToResult(tmpRb, "absolute", Mdbl(frontpropertyabsolute))
            If FrontPropertyHandle <> "" Then ceResultBuffer.AddStringToResult(tmpRb, "handle", FrontPropertyHandle)
            ceResultBuffer.AddResultBufferToResult(rb, "frontproperty", tmpRb)

            tmpRb = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            ceResultBuffer.AddDoubleToResult(tmpRb, "offset", Mdbl(frontofhouseoffset))
            ceResultBuffer.AddDoubleToResult(tmpRb, "elevation", Mdbl(frontofhouseelevation))
            ceResultBuffer.AddStringToResult(tmpRb, "description", frontofhousedescription.Text)
            ceResultBuffer.AddBooleanToResult(tmpRb, "insert", frontofhouseinsert.Checked)
            ceResultBuffer.AddDoubleToResult(tmpRb, "delta", Mdbl(frontofhousedelta))
            ceResultBuffer.AddDoubleToResult(tmpRb, "grade", Mdbl(frontofhousegrade))
            ceResultBuffer.AddStringToResult(tmpRb, "pointlabelstyle", frontofhousepointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(tmpRb, "absolute", Mdbl(frontofhouseabsolute))
            ceResultBuffer.AddBooleanToResult(tmpRb, "parallel", frontofhouseparallel.Checked)
            ceResultBuffer.AddBooleanToResult(tmpRb, "perpendicular", frontofhouseperpendicular.Checked)
            If FrontofHouseHandle <> "" Then ceResultBuffer.AddStringToResult(tmpRb, "handle", FrontofHouseHandle)
            ceResultBuffer.AddResultBufferToResult(rb, "frontofhouse", tmpRb)

            tmpRb = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            ceResultBuffer.AddDoubleToResult(tmpRb, "offset", Mdbl(backofhouseoffset))
            ceResultBuffer.AddDoubleToResult(tmpRb, "elevation", Mdbl(backofhouseelevation))
            ceResultBuffer.AddStringToResult(tmpRb, "description", backofhousedescription.Text)
            ceResultBuffer.AddBooleanToResult(tmpRb, "insert", backofhouseinsert.Checked)
            ceResultBuffer.AddDoubleToResult(tmpRb, "delta", Mdbl(backofhousedelta))
            ceResultBuffer.AddDoubleToResult(tmpRb, "grade", Mdbl(backofhousegrade))
            ceResultBuffer.AddStringToResult(tmpRb, "pointlabelstyle", backofhousepointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(tmpRb, "absolute", Mdbl(backofhouseabsolute))
            ceResultBuffer.AddBooleanToResult(tmpRb, "parallel", backofhouseparallel.Checked)
            ceResultBuffer.AddBooleanToResult(tmpRb, "perpendicular", backofhouseperpendicular.Checked)
            If BackofHouseHandle <> "" Then ceResultBuffer.AddStringToResult(tmpRb, "handle", BackofHouseHandle)
            ceResultBuffer.AddResultBufferToResult(rb, "backofhouse", tmpRb)

            tmpRb = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            ceResultBuffer.AddDoubleToResult(tmpRb, "offset", Mdbl(swaleoffset))
            ceResultBuffer.AddDoubleToResult(tmpRb, "elevation", Mdbl(swaleelevation))
            ceResultBuffer.AddStringToResult(tmpRb, "description", swaledescription.Text)
            ceResultBuffer.AddBooleanToResult(tmpRb, "insert", swaleinsert.Checked)
            ceResultBuffer.AddDoubleToResult(tmpRb, "delta", Mdbl(swaledelta))
            ceResultBuffer.AddDoubleToResult(tmpRb, "grade", Mdbl(swalegrade))
            ceResultBuffer.AddStringToResult(tmpRb, "pointlabelstyle", swalepointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(tmpRb, "absolute", Mdbl(swaleabsolute))
            ceResultBuffer.AddBooleanToResult(tmpRb, "parallel", swaleparallel.Checked)
            ceResultBuffer.AddBooleanToResult(tmpRb, "perpendicular", swaleperpendicular.Checked)
            If SwaleHandle <> "" Then ceResultBuffer.AddStringToResult(tmpRb, "handle", SwaleHandle)
            ceResultBuffer.AddResultBufferToResult(rb, "swale", tmpRb)

            ' rearproperty sends "edit" instead of "insert", an empty pointlabelstyle, and no
            ' parallel or perpendicular keys.
            tmpRb = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            ceResultBuffer.AddDoubleToResult(tmpRb, "offset", Mdbl(rearpropertyoffset))
            ceResultBuffer.AddDoubleToResult(tmpRb, "elevation", Mdbl(rearpropertyelevation))
            ceResultBuffer.AddDoubleToResult(tmpRb, "delta", Mdbl(rearpropertydelta))
            ceResultBuffer.AddDoubleToResult(tmpRb, "grade", Mdbl(rearpropertygrade))
            ceResultBuffer.AddStringToResult(tmpRb, "pointlabelstyle", "")
            ceResultBuffer.AddStringToResult(tmpRb, "description", rearpropertydescription.Text)
            ceResultBuffer.AddBooleanToResult(tmpRb, "edit", rearpropertyelevationedit.Checked)
            ceResultBuffer.AddDoubleToResult(tmpRb, "absolute", Mdbl(rearpropertyabsolute))
            If RearPropertyHandle <> "" Then ceResultBuffer.AddStringToResult(tmpRb, "handle", RearPropertyHandle)
            ceResultBuffer.AddResultBufferToResult(rb, "rearproperty", tmpRb)

            Return rb
        End Get
    End Property

    ''' <summary>
    ''' Writes a preset to an XML file the user picks. A new file is first seeded with an empty
    ''' configuration/appSettings skeleton. An existing file is loaded as it is, so keys it already
    ''' holds are overwritten and any others are kept. Only some values are stored: styles,
    ''' descriptions, flags, grades and the offsets of the optional points. Elevations, absolute
    ''' positions and the frontproperty and rearproperty offsets are left out; after loading,
    ''' ReadSettings recomputes them from the loaded values and what is already on the form.
    ''' </summary>
    Public Sub SaveSettings()

        Dim fd As SaveFileDialog = New SaveFileDialog()
        fd.InitialDirectory = ""
        fd.Filter = "xml files (*.xml)|*.xml|All files (*.*)|*.*"
        fd.DefaultExt = ".xml"
        fd.FilterIndex = 1
        fd.RestoreDirectory = True
        ' Cancelling the dialog writes nothing.
        If fd.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        ' The skeleton provides the /configuration/appSettings path that SaveSetting looks for.
        If Not System.IO.File.Exists(fd.FileName) Then
            Dim objWriter As New System.IO.StreamWriter(System.IO.File.Open(fd.FileName, IO.FileMode.Create))
            objWriter.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
            objWriter.WriteLine("<configuration>")
            objWriter.WriteLine("  <appSettings>")
            objWriter.WriteLine("    <!--   User application and configured property settings go here.-->")
            objWriter.WriteLine("    <!--   Example: <add key=""settingName"" value=""settingValue""/> -->")
            objWriter.WriteLine("  </appSettings>")
            objWriter.WriteLine("</configuration>")
            objWriter.Close()
        End If

        Dim document As XmlDocument = New XmlDocument()
        ' With no resolver, loading does not fetch external DTDs or entities that the file might
        ' reference.
        document.XmlResolver = Nothing
        document.Load(fd.FileName)

        ' Key names are fixed strings shared with ReadSettings and must match there. Several keys
        ' name a pair of points: "clroadguttergrade" holds the gutter grade. "pointlabelstyle"
        ' holds clPointStyle, while the "...pointstyle" keys hold the label styles. The String
        ' parameter converts Doubles and Booleans to text, Booleans as "True" or "False", which
        ' MBool accepts.
        SaveSetting(document, "pointlabelstyle", clPointStyle.Text)
        SaveSetting(document, "clroadoffset", Mdbl(clroadoffset))
        SaveSetting(document, "clroaddescription", clroaddescription.Text)
        SaveSetting(document, "clroadinsert", clroadinsert.Checked)
        SaveSetting(document, "clroadpointstyle", clroadpointlabelstyle.Text)
        SaveSetting(document, "clroadparallel", clroadparallel.Checked)
        SaveSetting(document, "clroadperpendicular", clroadperpendicular.Checked)
        SaveSetting(document, "clroadguttergrade", Mdbl(guttergrade))
        SaveSetting(document, "gutteroffset", Mdbl(gutteroffset))
        SaveSetting(document, "gutterdescription", gutterdescription.Text)
        SaveSetting(document, "gutterinsert", gutterinsert.Checked)
        SaveSetting(document, "gutterpointstyle", gutterpointlabelstyle.Text)
        SaveSetting(document, "gutterparallel", gutterparallel.Checked)
        SaveSetting(document, "gutterperpendicular", gutterperpendicular.Checked)
        SaveSetting(document, "guttertopofcurbgrade", Mdbl(topofcurbgrade))
        SaveSetting(document, "topofcurboffset", Mdbl(topofcurboffset))
        SaveSetting(document, "topofcurbdescription", topofcurbdescription.Text)
        SaveSetting(document, "topofcurbinsert", topofcurbinsert.Checked)
        SaveSetting(document, "topofcurbpointstyle", topofcurbpointlabelstyle.Text)
        SaveSetting(document, "topofcurbparallel", topofcurbparallel.Checked)
        SaveSetting(document, "topofcurbperpendicular", topofcurbperpendicular.Checked)
        SaveSetting(document, "topofcurbfrontpropertygrade", Mdbl(frontpropertygrade))
        SaveSetting(document, "frontpropertyfrontofhousegrade", Mdbl(frontofhousegrade))
        SaveSetting(document, "frontofhouseoffset", Mdbl(frontofhouseoffset))
        SaveSetting(document, "frontofhousedescription", frontofhousedescription.Text)
        SaveSetting(document, "frontofhouseinsert", frontofhouseinsert.Checked)
        SaveSetting(document, "frontofhousepointstyle", frontofhousepointlabelstyle.Text)
        SaveSetting(document, "frontofhouseparallel", frontofhouseparallel.Checked)
        SaveSetting(document, "frontofhouseperpendicular", frontofhouseperpendicular.Checked)
        SaveSetting(document, "frontofhousebackofhousegrade", Mdbl(backofhousegrade))
        SaveSetting(document, "backofhouseoffset", Mdbl(backofhouseoffset))
        SaveSetting(document, "backofhousedescription", backofhousedescription.Text)
        SaveSetting(document, "backofhouseinsert", backofhouseinsert.Checked)
        SaveSetting(document, "backofhousepointstyle", backofhousepointlabelstyle.Text)
        SaveSetting(document, "backofhouseparallel", backofhouseparallel.Checked)
        SaveSetting(document, "backofhouseperpendicular", backofhouseperpendicular.Checked)
        SaveSetting(document, "backofhouseswalegrade", Mdbl(swalegrade))
        SaveSetting(document, "swaleoffset", Mdbl(swaleoffset))
        SaveSetting(document, "swaledescription", swaledescription.Text)
        SaveSetting(document, "swaleinsert", swaleinsert.Checked)
        SaveSetting(document, "swalepointstyle", swalepointlabelstyle.Text)
        SaveSetting(document, "swaleparallel", swaleparallel.Checked)
        SaveSetting(document, "swaleperpendicular", swaleperpendicular.Checked)
        ' The key is spelled "swalerearproperytgrade" both here and in ReadSettings. Both must
        ' change together, or the rear grade stops loading from files already saved.
        SaveSetting(document, "swalerearproperytgrade", Mdbl(rearpropertygrade))
        SaveSetting(document, "rearpropertydescription", rearpropertydescription.Text)
        SaveSetting(document, "rearpropertyelevationedit", rearpropertyelevationedit.Checked)

        ' Saving overwrites the chosen file in place.
        document.Save(fd.FileName)
    End Sub

    ''' <summary>
    ''' Sets one appSettings entry. If an add element with the key exists, its value attribute is
    ''' replaced. Otherwise a new add element is appended under /configuration/appSettings, and
    ''' appSettings is first created under /configuration if missing. If the root is not
    ''' configuration, the lookup returns Nothing and the AppendChild call fails. That error is
    ''' rethrown as "Could not set value", with the original as the inner exception.
    ''' </summary>
    Private Sub SaveSetting(ByVal xd As XmlDocument, ByVal key As String, ByVal value As String)

        ' The XPath is absolute, so it matches from the document root whichever node it is called
        ' on.
        Dim xe As XmlElement = xd.DocumentElement.SelectSingleNode("/configuration/appSettings/add[@key=""" & key & """]")
        If Not xe Is Nothing Then
            xe.Attributes.GetNamedItem("value").Value = value
        Else
            xe = xd.CreateElement("add")
            xe.SetAttribute("key", key)
            xe.SetAttribute("value", value)
            Dim xn As XmlNode = xd.DocumentElement.SelectSingleNode("/configuration/appSettings")
            If Not xn Is Nothing Then
                xn.AppendChild(xe)
            Else
                Try
                    xn = xd.DocumentElement.SelectSingleNode("/configuration")
                    xn.AppendChild(xd.CreateElement("appSettings"))
                    xn = xd.DocumentElement.SelectSingleNode("/configuration/appSettings")
                    xn.AppendChild(xe)
                Catch ex As System.Exception
                    Throw New System.Exception("Could not set value", ex)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies a preset over the current values. A key missing from the file gives Nothing, which
    ''' leaves a text box empty. The guard is held while loading, so an insert box that changes
    ''' only updates visibility.
    ''' </summary>
    Public Sub ReadSettings()

        Dim settings As XmlDocument = New XmlDocument()

        Dim fd As OpenFileDialog = New OpenFileDialog()
        fd.InitialDirectory = ""
        fd.Filter = "xml files (*.xml)|*.xml|All files (*.*)|*.*"
        fd.DefaultExt = ".xml"
        fd.FilterIndex = 1
        fd.RestoreDirectory = True
        If fd.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        settings.XmlResolver = Nothing
        ' Load throws on a missing or malformed file before the guard is changed.
        settings.Load(fd.FileName)
        ' The caller's guard value is kept and restored in Finally, so an exception while applying
        ' values cannot leave the handlers muted.
        Dim co As Boolean = InProcess
        InProcess = True
        Try

        ' Values are applied in the order SaveSettings wrote them. Text boxes get the stored text
        ' as is, without Mstr rounding. Most check boxes go through MBool, so a missing key clears
        ' them.
        clPointStyle.Text = ReadSetting(settings, "pointlabelstyle")
        clroadoffset.Text = ReadSetting(settings, "clroadoffset")
        clroaddescription.Text = ReadSetting(settings, "clroaddescription")
        clroadinsert.Checked = MBool(ReadSetting(settings, "clroadinsert"))
        clroadpointlabelstyle.Text = ReadSetting(settings, "clroadpointstyle")
        clroadparallel.Checked = MBool(ReadSetting(settings, "clroadparallel"))
        clroadperpendicular.Checked = MBool(ReadSetting(settings, "clroadperpendicular"))
        guttergrade.Text = ReadSetting(settings, "clroadguttergrade")
        gutteroffset.Text = ReadSetting(settings, "gutteroffset")
        gutterdescription.Text = ReadSetting(settings, "gutterdescription")
        gutterinsert.Checked = MBool(ReadSetting(settings, "gutterinsert"))
        gutterpointlabelstyle.Text = ReadSetting(settings, "gutterpointstyle")
        gutterparallel.Checked = MBool(ReadSetting(settings, "gutterparallel"))
        gutterperpendicular.Checked = MBool(ReadSetting(settings, "gutterperpendicular"))
        topofcurbgrade.Text = ReadSetting(settings, "guttertopofcurbgrade")
        topofcurboffset.Text = ReadSetting(settings, "topofcurboffset")
        topofcurbdescription.Text = ReadSetting(settings, "topofcurbdescription")
        topofcurbinsert.Checked = MBool(ReadSetting(settings, "topofcurbinsert"))
        topofcurbpointlabelstyle.Text = ReadSetting(settings, "topofcurbpointstyle")
        topofcurbparallel.Checked = MBool(ReadSetting(settings, "topofcurbparallel"))
        topofcurbperpendicular.Checked = MBool(ReadSetting(settings, "topofcurbperpendicular"))
        frontpropertygrade.Text = ReadSetting(settings, "topofcurbfrontpropertygrade")
        frontofhousegrade.Text = ReadSetting(settings, "frontpropertyfrontofhousegrade")
        frontofhouseoffset.Text = ReadSetting(settings, "frontofhouseoffset")
        frontofhousedescription.Text = ReadSetting(settings, "frontofhousedescription")
        frontofhouseinsert.Checked = MBool(ReadSetting(settings, "frontofhouseinsert"))
        frontofhousepointlabelstyle.Text = ReadSetting(settings, "frontofhousepointstyle")
        frontofhouseparallel.Checked = MBool(ReadSetting(settings, "frontofhouseparallel"))
        frontofhouseperpendicular.Checked = MBool(ReadSetting(settings, "frontofhouseperpendicular"))
        backofhousegrade.Text = ReadSetting(settings, "frontofhousebackofhousegrade")
        backofhouseoffset.Text = ReadSetting(settings, "backofhouseoffset")
        backofhousedescription.Text = ReadSetting(settings, "backofhousedescription")
        backofhouseinsert.Checked = ReadSetting(settings, "backofhouseinsert")
        backofhousepointlabelstyle.Text = ReadSetting(settings, "backofhousepointstyle")
        backofhouseparallel.Checked = ReadSetting(settings, "backofhouseparallel")
        backofhouseperpendicular.Checked = ReadSetting(settings, "backofhouseperpendicular")
        swalegrade.Text = ReadSetting(settings, "backofhouseswalegrade")
        swaleoffset.Text = ReadSetting(settings, "swaleoffset")
        swaledescription.Text = ReadSetting(settings, "swaledescription")
        swaleinsert.Checked = MBool(ReadSetting(settings, "swaleinsert"))
        swalepointlabelstyle.Text = ReadSetting(settings, "swalepointstyle")
        swaleparallel.Checked = MBool(ReadSetting(settings, "swaleparallel"))
        swaleperpendicular.Checked = MBool(ReadSetting(settings, "swaleperpendicular"))
        rearpropertygrade.Text = ReadSetting(settings, "swalerearproperytgrade")
        rearpropertydescription.Text = ReadSetting(settings, "rearpropertydescription")
        rearpropertyelevationedit.Checked = MBool(ReadSetting(settings, "rearpropertyelevationedit"))
        Finally
            InProcess = co
        End Try

        ' Because the handlers were muted above, this single call runs ValidateOffsets and then
        ' RecalculateElevationsFromGrades once. That clamps the loaded offsets and recomputes
        ' absolutes, deltas and elevations. Neither method checks the guard on entry, so they run
        ' even if the caller already held it.
        gutteroffset_Leave(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Public counterpart of SaveSetting: returns the value attribute of the matching add element,
    ''' or Nothing when there is none.
    ''' </summary>
    Public Function ReadSetting(ByVal xd As XmlDocument, ByVal key As String) As String
        Dim xn As XmlNode = xd.DocumentElement.SelectSingleNode("/configuration/appSettings/add[@key=""" & key & """]")
        If Not xn Is Nothing Then
            Return xn.Attributes.GetNamedItem("value").Value
        Else
            Return Nothing
        End If
    End Function


    Private Sub UpdateDeltaAndGrade()

    End Sub

    ''' <summary>
    ''' Reads a number from a Label or TextBox. Empty text gives 0, so a cleared field counts as
    ''' zero in every chain. Other text goes through CDbl, which follows the current culture and
    ''' throws on text such as "abc".
    ''' </summary>
    Private Function Mdbl(ByVal field As System.Windows.Forms.Control) As Double
        Dim tmpstr As String
        If TypeOf field Is Windows.Forms.Label Then tmpstr = DirectCast(field, Windows.Forms.Label).Text
        If TypeOf field Is Windows.Forms.TextBox Then tmpstr = DirectCast(field, Windows.Forms.TextBox).Text
        If tmpstr = "" Then
            Return 0
        Else
            Return CDbl(tmpstr)
        End If
    End Function

    ''' <summary>
    ''' Rounds to two decimals and returns the result as text through implicit conversion; for
    ''' example, 12.3456 gives "12.35". Math.Round sends exact midpoints to the even digit. Every
    ''' derived value shown on the form passes through here, so later reads of those fields see the
    ''' rounded figure.
    ''' </summary>
    Private Function Mstr(ByVal field As Double) As String
        Return Math.Round(field, 2)
    End Function

    ''' <summary>
    ''' Returns True only for a non-Nothing string equal to "TRUE" in any case, such as "True" or
    ''' "true". Nothing, "", "1" and "yes" all give False.
    ''' </summary>
    Private Function MBool(ByVal field As String) As Boolean
        If field IsNot Nothing AndAlso field.ToUpper = "TRUE" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Rebuilds absolute positions by walking the points in order and adding each inserted point's
    ''' offset to a running position, absvar. The front segment runs from clroad, forced to 0, to
    ''' the frontproperty absolute position; the back segment runs from there to the rearproperty
    ''' absolute position. A point whose running total would pass the end of its segment has its
    ''' offset cut so it reaches the end exactly; there is no lower bound. The frontproperty and
    ''' rearproperty offsets take whatever distance remains. Neither boundary absolute is written
    ''' here.
    ''' </summary>
    Private Sub ValidateOffsets()
        Dim oldinprocess As Boolean = InProcess
        InProcess = True
        ' Holds the frontproperty absolute position first, as the end of the front segment, and is
        ' reloaded with the rearproperty absolute when the back segment starts.
        Dim rearpropertyabs As Double = Mdbl(frontpropertyabsolute)
        Dim absvar As Double = 0

        ' clroad is the origin of the front segment, so its offset and absolute are shown as 0
        ' whatever LoadData supplied.
        clroadoffset.Text = 0
        clroadabsolute.Text = 0

        ' Example with frontproperty absolute 30: gutter offset 2 gives gutter absolute 2, and top
        ' of curb offset 0.5 gives 2.5, so the frontproperty offset becomes 27.5. Had the gutter
        ' offset been 35, the sum 0 + 35 > 30 would cut it to 30. The top of curb offset would
        ' then be cut to 0, leaving a frontproperty offset of 0.
        If gutterinsert.Checked = True Then
            If absvar + Mdbl(gutteroffset) > rearpropertyabs Then gutteroffset.Text = Mstr(rearpropertyabs - absvar)
            gutterabsolute.Text = Mstr(absvar + Mdbl(gutteroffset))
            ' Reading back the rounded text keeps the next point's position consistent with what
            ' the form shows.
            absvar = Mdbl(gutterabsolute)
        End If

        If topofcurbinsert.Checked = True Then
            If absvar + Mdbl(topofcurboffset) > rearpropertyabs Then topofcurboffset.Text = Mstr(rearpropertyabs - absvar)
            topofcurbabsolute.Text = Mstr(absvar + Mdbl(topofcurboffset))
            absvar = Mdbl(topofcurbabsolute)
        End If

        ' frontproperty takes the rest of the front segment. With both optional front points
        ' unchecked, its offset is the full distance from clroad.
        frontpropertyoffset.Text = Mstr(rearpropertyabs - absvar)
        absvar = rearpropertyabs

        ' Example with rearproperty absolute 130, starting from 30: front of house offset 20 gives
        ' 50 and back of house offset 40 gives 90. A swale offset of 50 would reach 140, so it is
        ' cut to 40, giving 130 and a rearproperty offset of 0.
        rearpropertyabs = Mdbl(rearpropertyabsolute)

        If frontofhouseinsert.Checked = True Then
            If absvar + Mdbl(frontofhouseoffset) > rearpropertyabs Then frontofhouseoffset.Text = Mstr(rearpropertyabs - absvar)
            frontofhouseabsolute.Text = Mstr(absvar + Mdbl(frontofhouseoffset))
            absvar = Mdbl(frontofhouseabsolute)
        End If

        If backofhouseinsert.Checked = True Then
            If absvar + Mdbl(backofhouseoffset) > rearpropertyabs Then backofhouseoffset.Text = Mstr(rearpropertyabs - absvar)
            backofhouseabsolute.Text = Mstr(absvar + Mdbl(backofhouseoffset))
            absvar = Mdbl(backofhouseabsolute)
        End If

        If swaleinsert.Checked = True Then
            If absvar + Mdbl(swaleoffset) > rearpropertyabs Then swaleoffset.Text = Mstr(rearpropertyabs - absvar)
            swaleabsolute.Text = Mstr(absvar + Mdbl(swaleoffset))
            absvar = Mdbl(swaleabsolute)
        End If

        rearpropertyoffset.Text = Mstr(rearpropertyabs - absvar)
        absvar = rearpropertyabs
        InProcess = oldinprocess
    End Sub

    ''' <summary>
    ''' Inverse of ValidateOffsets: each inserted point's offset becomes its absolute position minus
    ''' that of the previous inserted point, starting from clroad's absolute. The insert handlers
    ''' call it before ValidateOffsets so that toggling one point keeps the others where they are.
    ''' Absolute fields of unchecked points keep their old text while hidden, so checking a point
    ''' again puts it back at its earlier position. It writes only Text, which raises no Leave
    ''' events, and it does not touch the guard.
    ''' </summary>
    Private Sub RecalcOffsetsfromAbsolutes()
        Dim currabsolute As Double = Mdbl(clroadabsolute)

        Dim currabsolute2 As Double
        Dim currabsolute3 As Double

        ' Example: clroad 0, gutter 2, top of curb 2.5. Unchecking the gutter makes the top of
        ' curb offset 2.5 - 0 = 2.5, and ValidateOffsets then places it at absolute 2.5 again.
        If gutterinsert.Checked = True Then
            currabsolute2 = Mdbl(gutterabsolute)
            currabsolute3 = currabsolute2 - currabsolute
            gutteroffset.Text = Mstr(currabsolute3)
            currabsolute = currabsolute2
        End If

        If topofcurbinsert.Checked = True Then
            currabsolute2 = Mdbl(topofcurbabsolute)
            currabsolute3 = currabsolute2 - currabsolute
            topofcurboffset.Text = Mstr(currabsolute3)
            currabsolute = currabsolute2
        End If

        ' frontproperty has no insert box, so its offset is always rebuilt here; the same holds
        ' for rearproperty below.
        currabsolute2 = Mdbl(frontpropertyabsolute)
        currabsolute3 = currabsolute2 - currabsolute
        frontpropertyoffset.Text = Mstr(currabsolute3)
        currabsolute = currabsolute2

        If frontofhouseinsert.Checked = True Then
            currabsolute2 = Mdbl(frontofhouseabsolute)
            currabsolute3 = currabsolute2 - currabsolute
            frontofhouseoffset.Text = Mstr(currabsolute3)
            currabsolute = currabsolute2
        End If

        If backofhouseinsert.Checked = True Then
            currabsolute2 = Mdbl(backofhouseabsolute)
            currabsolute3 = currabsolute2 - currabsolute
            backofhouseoffset.Text = Mstr(currabsolute3)
            currabsolute = currabsolute2
        End If

        If swaleinsert.Checked = True Then
            currabsolute2 = Mdbl(swaleabsolute)
            currabsolute3 = currabsolute2 - currabsolute
            swaleoffset.Text = Mstr(currabsolute3)
            currabsolute = currabsolute2
        End If

        currabsolute2 = Mdbl(rearpropertyabsolute)
        currabsolute3 = currabsolute2 - currabsolute
        rearpropertyoffset.Text = Mstr(currabsolute3)
        currabsolute = currabsolute2

    End Sub

    ''' <summary>
    ''' Walks the points in order from the clroad elevation. Each inserted point gets delta = offset
    ''' * grade / 100 and elevation = previous elevation + delta. Example: clroad elevation 100,
    ''' gutter offset 2 and grade -2 give delta -0.04 and elevation 99.96. A top of curb offset of
    ''' 0.5 and grade of 12 then give 0.06 and 100.02. The running elevation keeps full precision
    ''' while the boxes show values rounded by Mstr. Unchecked points are skipped and their boxes
    ''' are left as they were.
    ''' </summary>
    Private Sub RecalculateElevationsFromGrades()
        Dim curroffset As Double
        Dim currdelta As Double
        Dim currelev As Double
        Dim currgrade As Double
        Dim checkval As Double

        Dim oldinprocess As Boolean = InProcess
        InProcess = True

        ' The chain starts from the clroad elevation as typed; nothing here changes it.
        currelev = Mdbl(clroadelevation)

        If gutterinsert.Checked = True Then
            curroffset = Mdbl(gutteroffset)
            currgrade = Mdbl(guttergrade)
            currdelta = curroffset * (currgrade / 100)
            checkval = currelev + currdelta
            currelev = checkval
            gutterdelta.Text = Mstr(currdelta)
            gutterelevation.Text = Mstr(checkval)
        End If

        If topofcurbinsert.Checked = True Then
            curroffset = Mdbl(topofcurboffset)
            currgrade = Mdbl(topofcurbgrade)
            currdelta = curroffset * (currgrade / 100)
            checkval = currelev + currdelta
            currelev = checkval
            topofcurbdelta.Text = Mstr(currdelta)
            topofcurbelevation.Text = Mstr(checkval)
        End If

        ' frontproperty has no insert box and is always included in the chain.
        curroffset = Mdbl(frontpropertyoffset)
        currgrade = Mdbl(frontpropertygrade)
        currdelta = curroffset * (currgrade / 100)
        checkval = currelev + currdelta
        currelev = checkval
        frontpropertydelta.Text = Mstr(currdelta)
        frontpropertyelevation.Text = Mstr(checkval)

        If frontofhouseinsert.Checked = True Then
            curroffset = Mdbl(frontofhouseoffset)
            currgrade = Mdbl(frontofhousegrade)
            currdelta = curroffset * (currgrade / 100)
            checkval = currelev + currdelta
            currelev = checkval
            frontofhousedelta.Text = Mstr(currdelta)
            frontofhouseelevation.Text = Mstr(checkval)
        End If

        If backofhouseinsert.Checked = True Then
            currgrade = Mdbl(backofhousegrade)
            curroffset = Mdbl(backofhouseoffset)
            currdelta = curroffset * (currgrade / 100)
            checkval = currelev + currdelta
            currelev = checkval
            backofhousedelta.Text = Mstr(currdelta)
            backofhouseelevation.Text = Mstr(checkval)
        End If

        If swaleinsert.Checked = True Then
            currgrade = Mdbl(swalegrade)
            curroffset = Mdbl(swaleoffset)
            currdelta = curroffset * (currgrade / 100)
            checkval = currelev + currdelta
            currelev = checkval
            swaledelta.Text = Mstr(currdelta)
            swaleelevation.Text = Mstr(checkval)
        End If

        ' With rearpropertyelevationedit checked, the rear elevation follows from the grade like
        ' every other point. Unchecked, the rear elevation is held and the grade is solved from
        ' it: delta = rear elevation - running elevation, and grade = delta / offset * 100.
        ' Example: a rear elevation of 101.5 after a running 100.9 over offset 10 gives delta 0.6
        ' and grade 6. An offset of 0 or less gives grade 0 instead of dividing.
        If rearpropertyelevationedit.Checked = True Then
            currgrade = Mdbl(rearpropertygrade)
            curroffset = Mdbl(rearpropertyoffset)
            currdelta = curroffset * (currgrade / 100)
            checkval = currelev + currdelta
            currelev = checkval
            rearpropertydelta.Text = Mstr(currdelta)
            rearpropertyelevation.Text = Mstr(checkval)
        Else
            checkval = Mdbl(rearpropertyelevation)
            curroffset = Mdbl(rearpropertyoffset)
            currdelta = checkval - currelev
            If curroffset > 0 Then
                currgrade = currdelta / curroffset * 100
            Else
                currgrade = 0
            End If
            rearpropertydelta.Text = Mstr(currdelta)
            rearpropertygrade.Text = Mstr(currgrade)
        End If

        InProcess = oldinprocess
    End Sub

    ''' <summary>
    ''' When the gutter delta is typed, this back-solves the grade as delta / offset * 100 against
    ''' the gutter offset, then reruns the whole chain, which recomputes the delta from the rounded
    ''' grade. Example: delta 0.333 over offset 7 gives grade 4.757..., shown as 4.76. The delta
    ''' then becomes 7 * 0.0476 = 0.3332, shown as 0.33. An offset of 0 or less sets the grade to 0.
    ''' The six delta handlers below do the same for their own point.
    ''' </summary>
    Private Sub clroadgutterdelta_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gutterdelta.Leave
        If InProcess Then Exit Sub
        Dim gutterdel As Double = Mdbl(gutterdelta)
        Dim clroadoff As Double = Mdbl(gutteroffset)
        Dim gutgrade As Double
        If clroadoff > 0 Then
            gutgrade = gutterdel / clroadoff
        Else
            gutgrade = 0
        End If
        gutgrade = gutgrade * 100
        guttergrade.Text = Mstr(gutgrade)
        RecalculateElevationsFromGrades()
    End Sub

    Private Sub guttertopofcurbdelta_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles topofcurbdelta.Leave
        If InProcess Then Exit Sub
        Dim topcurbdel As Double = Mdbl(topofcurbdelta)
        Dim gutteroff As Double = Mdbl(topofcurboffset)
        Dim topofcurbgradeval As Double
        If gutteroff > 0 Then
            topofcurbgradeval = topcurbdel / gutteroff
        Else
            topofcurbgradeval = 0
        End If
        topofcurbgradeval = topofcurbgradeval * 100
        topofcurbgrade.Text = Mstr(topofcurbgradeval)
        RecalculateElevationsFromGrades()
    End Sub

    Private Sub topofcurbfrontpropertydelta_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles frontpropertydelta.Leave
        If InProcess Then Exit Sub
        Dim frontpropertydeltaval As Double = Mdbl(frontpropertydelta)
        Dim frontpropertyoffsetval As Double = Mdbl(frontpropertyoffset)
        Dim frontpropertygradeval As Double
        If frontpropertyoffsetval > 0 Then
            frontpropertygradeval = frontpropertydeltaval / frontpropertyoffsetval
        Else
            frontpropertygradeval = 0
        End If
        frontpropertygradeval = frontpropertygradeval * 100
        frontpropertygrade.Text = Mstr(frontpropertygradeval)
        RecalculateElevationsFromGrades()
    End Sub

    Private Sub frontpropertyfrontofhousedelta_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles frontofhousedelta.Leave
        If InProcess Then Exit Sub
        Dim frontofhousedeltaval As Double = Mdbl(frontofhousedelta)
        Dim frontofhouseoffsetval As Double = Mdbl(frontofhouseoffset)
        Dim frontofhousegradeval As Double
        If frontofhouseoffsetval > 0 Then
            frontofhousegradeval = frontofhousedeltaval / frontofhouseoffsetval
        Else
            frontofhousegradeval = 0
        End If
        frontofhousegradeval = frontofhousegradeval * 100
        frontofhousegrade.Text = Mstr(frontofhousegradeval)
        RecalculateElevationsFromGrades()
    End Sub

    Private Sub frontofhousebackofhousedelta_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles backofhousedelta.Leave
        If InProcess Then Exit Sub
        Dim backofhousedeltaval As Double = Mdbl(backofhousedelta)
        Dim backofhouseoffsetval As Double = Mdbl(backofhouseoffset)
        Dim backofhousegradeval As Double
        If backofhouseoffsetval > 0 Then
            backofhousegradeval = backofhousedeltaval / backofhouseoffsetval
        Else
            backofhousegradeval = 0
        End If
        backofhousegradeval = backofhousegradeval * 100
        backofhousegrade.Text = Mstr(backofhousegradeval)
        RecalculateElevationsFromGrades()
    End Sub

    Private Sub backofhouseswaledelta_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles swaledelta.Leave
        If InProcess Then Exit Sub
        Dim swaledeltaval As Double = Mdbl(swaledelta)
        Dim swaleoffsetval As Double = Mdbl(swaleoffset)
        Dim swalegradeval As Double
        If swaleoffsetval > 0 Then
            swalegradeval = swaledeltaval / swaleoffsetval
        Else
            swalegradeval = 0
        End If
        swalegradeval = swalegradeval * 100
        swalegrade.Text = Mstr(swalegradeval)
        RecalculateElevationsFromGrades()
    End Sub

    ''' <summary>
    ''' When rearpropertyelevationedit is unchecked, the recalculation that follows solves the grade
    ''' again from the held rear elevation, so the grade set here is replaced.
    ''' </summary>
    Private Sub swalerearpropertydelta_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rearpropertydelta.Leave
        If InProcess Then Exit Sub
        Dim rearpropertydeltaval As Double = Mdbl(rearpropertydelta)
        Dim rearpropertyoffsetval As Double = Mdbl(rearpropertyoffset)
        Dim rearpropertygradeval As Double
        If rearpropertyoffsetval > 0 Then
            rearpropertygradeval = rearpropertydeltaval / rearpropertyoffsetval
        Else
            rearpropertygradeval = 0
        End If
        rearpropertygradeval = rearpropertygradeval * 100
        rearpropertygrade.Text = Mstr(rearpropertygradeval)
        RecalculateElevationsFromGrades()
    End Sub

    ''' <summary>
    ''' A typed grade needs no back-solve because the chain rereads every grade. The six grade
    ''' handlers below do the same for their own boxes.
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
    ''' Enables the rear elevation, delta and grade boxes and shows the description only while the
    ''' box is checked. Nothing is recomputed here; the held-or-derived choice takes effect at the
    ''' next RecalculateElevationsFromGrades. It has no guard check, so it also runs when LoadData
    ''' or ReadSettings sets the box.
    ''' </summary>
    Private Sub rearpropertyelevationedit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rearpropertyelevationedit.CheckedChanged
        rearpropertyelevation.Enabled = rearpropertyelevationedit.Checked
        rearpropertydescription.Visible = rearpropertyelevationedit.Checked
        Handle_Enable_Of_Last_Delta_and_Grade()
    End Sub

    ''' <summary>
    ''' Keeps the rear delta and grade boxes enabled only while rearpropertyelevationedit is
    ''' checked. The house and swale insert handlers call it again after their recalculation.
    ''' </summary>
    Private Sub Handle_Enable_Of_Last_Delta_and_Grade()
        rearpropertydelta.Enabled = rearpropertyelevationedit.Checked
        rearpropertygrade.Enabled = rearpropertyelevationedit.Checked
    End Sub

    ''' <summary>
    ''' Offset edits have no guard check. ValidateOffsets first clamps the offsets and rebuilds the
    ''' absolutes, and the elevation chain then uses the new offsets. In the reverse order,
    ''' elevations would be computed from an offset that might still be cut. ReadSettings calls this
    ''' handler directly, and the four offset handlers below repeat it for their own boxes.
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
    ''' Visibility follows the box even under the guard, so LoadData and ReadSettings still show or
    ''' hide the fields. Without the guard, offsets are first re-derived from absolutes, then
    ''' clamped and re-chained, then elevations are recomputed. None of the three methods tests
    ''' clroadinsert, so for this point only the displayed fields change.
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
    ''' Shows or hides every gutter field. The recalculations that follow skip the gutter while it
    ''' is unchecked and keep the points after it at their absolute positions.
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

    ''' <summary>
    ''' The house and swale handlers also re-apply the rear delta and grade enable state once the
    ''' recalculation is done.
    ''' </summary>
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

    ''' <summary>
    ''' A typed elevation becomes a delta against the previous point's elevation, which for the
    ''' gutter is always clroad. The delta handler then back-solves the grade and reruns the chain.
    ''' Example: clroad 100 and gutter elevation 99.9 give delta -0.1, and with offset 2 the grade
    ''' becomes -5, so the chain returns 99.9. There is no guard check here: the delta is written
    ''' even while the guard is up, and the delta handler then stops.
    ''' </summary>
    Private Sub gutterelevation_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gutterelevation.Leave
        Dim gutterelev As Double
        Dim clroadelev As Double
        gutterelev = Mdbl(gutterelevation)
        clroadelev = Mdbl(clroadelevation)
        Dim gutterdel As Double = gutterelev - clroadelev
        gutterdelta.Text = Mstr(gutterdel)
        ' Calling the delta handler directly, with no sender, reuses its back-solve and
        ' recalculation.
        clroadgutterdelta_Leave(Nothing, Nothing)
    End Sub

    Private Sub topofcurbelevation_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles topofcurbelevation.Leave
        Dim topofcurbelev As Double
        Dim clroadelev As Double
        topofcurbelev = Mdbl(topofcurbelevation)
        ' The previous point is the gutter when it is inserted, otherwise clroad, matching the
        ' points RecalculateElevationsFromGrades chains through.
        If gutterinsert.Checked Then
            clroadelev = Mdbl(gutterelevation)
        Else
            clroadelev = Mdbl(clroadelevation)
        End If
        Dim topofcurbdel As Double = topofcurbelev - clroadelev
        topofcurbdelta.Text = Mstr(topofcurbdel)
        guttertopofcurbdelta_Leave(Nothing, Nothing)
    End Sub

    Private Sub frontpropertyelevation_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles frontpropertyelevation.Leave
        Dim frontpropertyelev As Double
        Dim clroadelev As Double
        frontpropertyelev = Mdbl(frontpropertyelevation)
        ' Falls back from top of curb to gutter to clroad, taking the nearest inserted point
        ' before frontproperty.
        If topofcurbinsert.Checked Then
            clroadelev = Mdbl(topofcurbelevation)
        ElseIf gutterinsert.Checked Then
            clroadelev = Mdbl(gutterelevation)
        Else
            clroadelev = Mdbl(clroadelevation)
        End If
        Dim frontpropertydel As Double = frontpropertyelev - clroadelev
        frontpropertydelta.Text = Mstr(frontpropertydel)
        topofcurbfrontpropertydelta_Leave(Nothing, Nothing)
    End Sub

    Private Sub frontofhouseelevation_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles frontofhouseelevation.Leave
        Dim frontofhouseelev As Double
        Dim clroadelev As Double
        frontofhouseelev = Mdbl(frontofhouseelevation)
        ' frontproperty is always in the chain, so front of house always measures from it.
        clroadelev = Mdbl(frontpropertyelevation)
        Dim frontofhousedel As Double = frontofhouseelev - clroadelev
        frontofhousedelta.Text = Mstr(frontofhousedel)
        frontpropertyfrontofhousedelta_Leave(Nothing, Nothing)
    End Sub

    Private Sub backofhouseelevation_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles backofhouseelevation.Leave
        Dim backofhouseelev As Double
        Dim clroadelev As Double
        backofhouseelev = Mdbl(backofhouseelevation)
        If frontofhouseinsert.Checked Then
            clroadelev = Mdbl(frontofhouseelevation)
        Else
            clroadelev = Mdbl(frontpropertyelevation)
        End If
        Dim backofhousedel As Double = backofhouseelev - clroadelev
        backofhousedelta.Text = Mstr(backofhousedel)
        frontofhousebackofhousedelta_Leave(Nothing, Nothing)
    End Sub

    Private Sub swaleelevation_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles swaleelevation.Leave
        Dim swaleelev As Double
        Dim clroadelev As Double
        swaleelev = Mdbl(swaleelevation)
        ' Searches back through the inserted points for the nearest one; frontproperty ends the
        ' search because it is always present.
        If backofhouseinsert.Checked Then
            clroadelev = Mdbl(backofhouseelevation)
        ElseIf frontofhouseinsert.Checked Then
            clroadelev = Mdbl(frontofhouseelevation)
        Else
            clroadelev = Mdbl(frontpropertyelevation)
        End If
        Dim swaledel As Double = swaleelev - clroadelev
        swaledelta.Text = Mstr(swaledel)
        backofhouseswaledelta_Leave(Nothing, Nothing)
    End Sub

    Private Sub rearpropertyelevation_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rearpropertyelevation.Leave
        Dim rearpropertyelev As Double
        Dim clroadelev As Double
        rearpropertyelev = Mdbl(rearpropertyelevation)
        ' Same backward search as for the swale, starting one point later.
        If swaleinsert.Checked Then
            clroadelev = Mdbl(swaleelevation)
        ElseIf backofhouseinsert.Checked Then
            clroadelev = Mdbl(backofhouseelevation)
        ElseIf frontofhouseinsert.Checked Then
            clroadelev = Mdbl(frontofhouseelevation)
        Else
            clroadelev = Mdbl(frontpropertyelevation)
        End If
        Dim rearpropertydel As Double = rearpropertyelev - clroadelev
        rearpropertydelta.Text = Mstr(rearpropertydel)
        swalerearpropertydelta_Leave(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The caller reads the choice through ReturnCode after the form closes.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        _retcode = "ok"
        Me.Close()
    End Sub

    ''' <summary>
    ''' Skip reports "cancel", the same code as closing the window without any button.
    ''' </summary>
    Private Sub cmdSkip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSkip.Click
        _retcode = "cancel"
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reports "exit", the only button that sends this code.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        _retcode = "exit"
        Me.Close()
    End Sub

    ''' <summary>
    ''' Looks up the help file through the host's file search for the current drawing and opens the
    ''' lot line topic. Any exception while finding or showing it is caught and ignored, so the
    ''' button then does nothing.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database
        db = ceDatabase.GetCurDwg()
        Try
            Dim file As String
            file = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, file, "lot_line-editor.htm")
        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Cancelling the save dialog inside SaveSettings leaves both the file and the form unchanged.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        SaveSettings()
    End Sub

    ''' <summary>
    ''' Loaded values replace the current ones and are recomputed by ReadSettings before control
    ''' returns.
    ''' </summary>
    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
        ReadSettings()
    End Sub

    ''' <summary>
    ''' Copies the clroad label style to the other five label style lists whenever its selection
    ''' changes. Each of those lists can still be changed on its own afterwards.
    ''' </summary>
    Private Sub clroadpointstyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles clroadpointlabelstyle.SelectedIndexChanged
        gutterpointlabelstyle.Text = clroadpointlabelstyle.Text
        topofcurbpointlabelstyle.Text = clroadpointlabelstyle.Text
        frontofhousepointlabelstyle.Text = clroadpointlabelstyle.Text
        backofhousepointlabelstyle.Text = clroadpointlabelstyle.Text
        swalepointlabelstyle.Text = clroadpointlabelstyle.Text
    End Sub


End Class
