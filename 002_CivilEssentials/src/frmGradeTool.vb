' Runs a dialog for a three-point grade line: elevations at points 1, 2 and 3, plus the horizontal
' distance, elevation delta and percent grade of segments 1-2 and 2-3, along with labelling
' options. SetInitialValues fills the controls from a ResultBuffer of named groups, and
' getInitialValues writes them into a new buffer together with ReturnCode, the action the user
' chose. Each action button stores its code in ReturnMethod and hides the form rather than closing
' it, so the form and its values remain for getInitialValues. Editing a number box marks the form
' dirty. Pressing Enter or leaving the box runs RecalcFields, which rederives the other values
' according to the checked grade option. The option radios themselves show, seed or collapse the
' point-3 fields.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class frmGradeTool
    ''' <summary>
    ''' Code of the action that hid the form, returned as ReturnCode. It is EXIT unless a pick,
    ''' reference-line or grades action set it.
    ''' </summary>
    Private ReturnMethod As String
    ''' <summary>
    ''' Set by every number box's TextChanged, including text written by code, and cleared by
    ''' RecalcFields. While it is False, RecalcFields does nothing, so leaving an unedited box costs
    ''' no recalculation.
    ''' </summary>
    Private IsDirty As Boolean

    ''' <summary>
    ''' Binds one grade text box to two labels. The box shows the grade rounded to SlopeRounding
    ''' places, while the full value is kept and shown in a label only when rounding dropped digits.
    ''' </summary>
    Private Class GradeClass
        Private myTextBox As TextBox
        Private myLabelBox As Label
        Private myLabelBoxb As Label
        Private _Grade As Double
        ''' <summary>
        ''' Text that the last Grade set wrote to the box; a match tells the getter that the user
        ''' has not retyped the grade.
        ''' </summary>
        Private _LastDisplayed As String = ""
        Private _SlopeRounding As Object
        Public Sub New(txtbox As TextBox, lblbox As Label, lblboxb As Label, SlopeRounding As Integer)
            myTextBox = txtbox
            myLabelBox = lblbox
            myLabelBoxb = lblboxb
            _SlopeRounding = SlopeRounding
        End Sub
        ''' <summary>
        ''' The getter returns the stored full-precision value while the box still shows the text
        ''' last written, and otherwise uses the typed text. Example with SlopeRounding 2: setting
        ''' 1.23456 shows 1.23 in the box and 1.23456 in the label, and reading back returns 1.23456
        ''' until the user types something else.
        ''' </summary>
        Public Property Grade() As Double
            Get
                ' The box text is compared trimmed and upper-cased, so spaces added around the
                ' number still count as unchanged.
                If _LastDisplayed = myTextBox.Text.Trim.ToUpper Then
                    Return _Grade
                Else
                    ' Returning the text converts it to Double implicitly, so the box must hold a
                    ' number before the getter is read; the recalculation routines check this
                    ' first with BoxesHoldNumbers.
                    Return myTextBox.Text
                End If
            End Get
            Set(value As Double)
                _Grade = value
                ' The label carries four more places than the box, enough to show the part the box
                ' hides.
                myLabelBox.Text = Math.Round(_Grade, _SlopeRounding + 4).ToString
                myTextBox.Text = Math.Round(_Grade, _SlopeRounding).ToString
                _LastDisplayed = myTextBox.Text
                ' The labels appear only when rounding changes the value: at two places 2.5 shows
                ' no labels, while 2.5678 shows them.
                If _Grade = Math.Round(_Grade, _SlopeRounding) Then
                    myLabelBox.Visible = False
                    myLabelBoxb.Visible = False
                Else
                    myLabelBox.Visible = True
                    myLabelBoxb.Visible = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' Reported visible when the box or the first label is visible. Setting it drives the box
        ''' directly but keeps the labels hidden whenever the grade needs no extra digits, the same
        ''' rule as the Grade setter.
        ''' </summary>
        Public Property Visible() As Boolean
            Get
                If myTextBox.Visible Or myLabelBox.Visible Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(value As Boolean)
                myTextBox.Visible = value
                If _Grade = Math.Round(_Grade, _SlopeRounding) Then
                    myLabelBox.Visible = False
                    myLabelBoxb.Visible = False
                Else
                    myLabelBox.Visible = value
                    myLabelBoxb.Visible = value
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Name of the text box last committed by Enter or focus loss; RecalcFields uses it to choose
    ''' which values to rederive.
    ''' </summary>
    Private WhichField As String
    ''' <summary>
    ''' Total horizontal distance from point 1 to point 3, taken at load as the sum of both segment
    ''' distances. Point 2 is moved by splitting it, with Dist2_3 set to this total minus Dist1_2.
    ''' </summary>
    Private Original_Distance As Double
    ''' <summary>
    ''' Segment 1-2 distance used when the point-3 fields are opened from the two-point state. It is
    ''' set to 10 at load when the buffer value is not positive, and it is updated to the current
    ''' distance each time the fields collapse.
    ''' </summary>
    Private Default_Distance As Double
    ''' <summary>
    ''' Distance 1-3 from the buffer; it replaces Original_Distance when collapsing the fields
    ''' releases a fixed point 2.
    ''' </summary>
    Private Distance_1_3 As Double
    ''' <summary>
    ''' Segment 1-2 grade used with Default_Distance when HoldElevation reopens the point-3 fields.
    ''' </summary>
    Private Default_Grade As Double
    Private Grade1_2Field As GradeClass
    Private Grade2_3Field As GradeClass
    ''' <summary>
    ''' While True, the segment 1-2 distance box is disabled and the Options button is hidden
    ''' whenever the point-3 fields are shown.
    ''' </summary>
    Private Block_2_Location_fixed As Boolean
    Private SelectedPointGroup As String

    ''' <summary>
    ''' Decimal places for elevations and deltas, slopes, and distances; these are fallbacks that
    ''' SetInitialValues replaces.
    ''' </summary>
    Private ElevRounding As Integer = 3
    Private SlopeRounding As Integer = 4
    Private DistanceRounding As Integer = 3

    ''' <summary>
    ''' Must run before the form is used, because it creates both GradeClass fields that every
    ''' recalculation and getInitialValues read. It sets rounding, fills each control from the
    ''' buffer, applies the option radios and visibility, fills the values a second time, and then
    ''' derives Original_Distance and the defaults from the loaded boxes.
    ''' </summary>
    Public Sub SetInitialValues(MyResBuff As ResultBuffer)

        ' Set first because checking radios below can run handlers that change ReturnMethod.
        ReturnMethod = "EXIT"

        SlopeRounding = CEUtil.SlopePrecision
        ' Elevation and distance places are kept at least one above the slope places: with slope
        ' precision 2 and elevation precision 1, elevations get 3 places. The buffer values read
        ' below replace these without that floor.
        ElevRounding = Math.Max(CEUtil.ElevationPrecision, SlopeRounding + 1)
        DistanceRounding = Math.Max(CEUtil.DistancePrecision, SlopeRounding + 1)



        ElevRounding = GetResBuffInteger(MyResBuff, "ElevationRounding", ElevRounding)
        SlopeRounding = GetResBuffInteger(MyResBuff, "SlopeRounding", SlopeRounding)
        DistanceRounding = GetResBuffInteger(MyResBuff, "DistanceRounding", DistanceRounding)
        ' The grade fields are built after the buffer's SlopeRounding is read, so they round with it.
        Grade1_2Field = New GradeClass(txtGrade1_2, lblGrade1_2, lblGrade1_2b, SlopeRounding)
        Grade2_3Field = New GradeClass(txtGrade2_3, lblGrade2_3a, lblGrade2_3b, SlopeRounding)

        ' A missing entry leaves point 2 free to move.
        Block_2_Location_fixed = GetResBuffBoolean(MyResBuff, "GT:Block_2_Location_fixed", False)

        ' The point group name is the first value of its group; an absent group leaves the combo
        ' box text unchanged.
        Dim MyResBuffEntry = ceResultBuffer.GetGroup(MyResBuff, "SelectedPointGroup")

        If MyResBuffEntry IsNot Nothing Then
            SelectedPointGroup = MyResBuffEntry.AsArray(0).Value
            cboPointGroup.Text = SelectedPointGroup
        End If

        SetControlText(MyResBuff, "GT:Block_1_Elevation", txtElev1, ElevRounding)
        ' An absent grade reads as 0, which the setter shows without the extra-digit labels.
        Grade1_2Field.Grade = GetResBuffReal(MyResBuff, "GT:Block_1_2_Grade")
        SetControlText(MyResBuff, "GT:Block_1_2_Delta", txtDelta1_2, ElevRounding)
        SetControlText(MyResBuff, "GT:Block_1_2_Distance", txtDist1_2, DistanceRounding)

        SetControlText(MyResBuff, "GT:Block_2_Elevation", txtElev2, ElevRounding)
        Grade2_3Field.Grade = GetResBuffReal(MyResBuff, "GT:Block_2_3_Grade")
        SetControlText(MyResBuff, "GT:Block_2_3_Delta", txtDelta2_3, ElevRounding)
        SetControlText(MyResBuff, "GT:Block_2_3_Distance", txtDist2_3, DistanceRounding)

        SetControlText(MyResBuff, "GT:Block_3_Elevation", txtElev3, ElevRounding)

        ' Leader and text sizes use 3 places on this first pass and DistanceRounding on the
        ' second.
        SetControlText(MyResBuff, "GT:LeaderLength", txtLeaderLength, 3)
        SetControlText(MyResBuff, "GT:LeaderArrow", txtLeaderArrow, 3)
        SetControlText(MyResBuff, "GT:TextSize", txtTextSize, 3)

        SetCheckBox(MyResBuff, "GT:LabelGrade", chkLabelGrade)
        SetCheckBox(MyResBuff, "GT:ShowPercent", chkAppendPct)
        SetCheckBox(MyResBuff, "GT:ShowAtSymbol", chkShowAtSymbol)
        SetCheckBox(MyResBuff, "GT:ShowDelta", chkShowDelta)
        SetCheckBox(MyResBuff, "GT:ShowDistance", chkShowDistance)

        ' Option names must match those written by getInitialValues; an unknown or empty name
        ' leaves the radios as they are. Checking a radio runs its CheckedChanged handler. That
        ' handler may recalculate and show or hide the point-3 fields using the values loaded so
        ' far.
        MyResBuffEntry = ceResultBuffer.GetGroup(MyResBuff, "GT:GradeOption")

        If MyResBuffEntry IsNot Nothing Then
            If MyResBuffEntry.AsArray(0).Value <> "" Then
                Select Case CStr(MyResBuffEntry.AsArray(0).Value)
                    Case "Hold Grade"
                        rbHoldGrade.Checked = True
                    Case "Hold Delta"
                        rbHoldDelta.Checked = True
                    Case "Hold Distance"
                        rbHoldDistance.Checked = True
                    Case "Interpolate"
                        rbInterpolate.Checked = True
                    Case "No Break"
                        rbNoBreak.Checked = True
                    Case "Hold Elevation"
                        rbHoldElevation.Checked = True
                End Select
            End If
        End If


        ' When the checked state changes, the distance radio handlers run, setting ReturnMethod to
        ' PICKREFERENCELINE or REMOVEREFERENCELINE and hiding the form; ReturnMethod is set back to
        ' EXIT afterwards, as loading is no user action.
        MyResBuffEntry = ceResultBuffer.GetGroup(MyResBuff, "GT:isPL")
        If MyResBuffEntry IsNot Nothing Then
            If MyResBuffEntry.AsArray(0).Value Then
                rbDistanceEntity.Checked = True
                ' Button6, which requests a reference line, is enabled here for the entity case.
                Button6.Enabled = True
            Else
                rbDistanceLinear.Checked = True
            End If
        End If
        ReturnMethod = "EXIT"

        '******
        '****** Set Leader Options: Hide when Block is being used
        '******
        MyResBuffEntry = ceResultBuffer.GetGroup(MyResBuff, "UseBlock")
        ' When labels use a block, the leader length, arrow and text size controls are hidden. Any
        ' other value shows them, and a missing entry leaves them unchanged.
        If MyResBuffEntry IsNot Nothing Then
            If MyResBuffEntry.AsArray(0).Value.ToString.ToUpper = "BLOCK" Then
                txtLeaderLength.Visible = False
                txtLeaderArrow.Visible = False
                txtTextSize.Visible = False
                lblTextSize.Visible = False
                lblLeaderArrow.Visible = False
                lblLeaderLength.Visible = False
            Else
                txtLeaderLength.Visible = True
                txtLeaderArrow.Visible = True
                txtTextSize.Visible = True
                lblTextSize.Visible = True
                lblLeaderArrow.Visible = True
                lblLeaderLength.Visible = True
            End If
        End If


        ''''' repeated due to load order
        SetControlText(MyResBuff, "GT:Block_1_Elevation", txtElev1, ElevRounding)
        Grade1_2Field.Grade = GetResBuffReal(MyResBuff, "GT:Block_1_2_Grade")
        SetControlText(MyResBuff, "GT:Block_1_2_Delta", txtDelta1_2, ElevRounding)
        SetControlText(MyResBuff, "GT:Block_1_2_Distance", txtDist1_2, DistanceRounding)

        SetControlText(MyResBuff, "GT:Block_2_Elevation", txtElev2, ElevRounding)
        Grade2_3Field.Grade = GetResBuffReal(MyResBuff, "GT:Block_2_3_Grade")
        SetControlText(MyResBuff, "GT:Block_2_3_Delta", txtDelta2_3, ElevRounding)
        SetControlText(MyResBuff, "GT:Block_2_3_Distance", txtDist2_3, DistanceRounding)

        SetControlText(MyResBuff, "GT:Block_3_Elevation", txtElev3, ElevRounding)

        SetControlText(MyResBuff, "GT:LeaderLength", txtLeaderLength, DistanceRounding)
        SetControlText(MyResBuff, "GT:LeaderArrow", txtLeaderArrow, DistanceRounding)
        SetControlText(MyResBuff, "GT:TextSize", txtTextSize, DistanceRounding)

        SetCheckBox(MyResBuff, "GT:LabelGrade", chkLabelGrade)
        ' Called directly because SetCheckBox raises CheckedChanged only when the state actually
        ' changes; without this call, an unchanged box would leave the dependent options in their
        ' designer state.
        GradeFieldsEnableOrDisable()
        SetCheckBox(MyResBuff, "GT:ShowPercent", chkAppendPct)
        SetCheckBox(MyResBuff, "GT:ShowAtSymbol", chkShowAtSymbol)
        SetCheckBox(MyResBuff, "GT:ShowDelta", chkShowDelta)
        SetCheckBox(MyResBuff, "GT:ShowDistance", chkShowDistance)

        ' The total comes from the boxes, which SetControlText never leaves empty; with distances
        ' 20 and 30 it is 50. It must follow the loading above, and Interpolate, HoldElevation,
        ' CloseFields2_3 and RecalcFields all read it.
        Original_Distance = CDbl(txtDist1_2.Text) + CDbl(txtDist2_3.Text)
        Default_Distance = GetResBuffReal(MyResBuff, "GT:Default_Distance")
        Distance_1_3 = GetResBuffReal(MyResBuff, "GT:Block_1_3_Distance")
        If Default_Distance <= 0 Then Default_Distance = 10
        Default_Grade = GetResBuffReal(MyResBuff, "GT:Default_Grade")

    End Sub

    ''' <summary>
    ''' Returns the first value of the named group as a Double. Type codes 5003 and 5001 are
    ''' converted when numeric, and code 5005 is converted when not empty. A missing group, any
    ''' other code, or a non-numeric value under the first two codes gives 0, so a stored 0 and an
    ''' absent entry look the same.
    ''' </summary>
    Public Function GetResBuffReal(MyResBuff As ResultBuffer, FieldName As String) As Double
        Dim MyResBuffEntry = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If MyResBuffEntry IsNot Nothing Then
            If MyResBuffEntry.AsArray(0).TypeCode = 5003 Or MyResBuffEntry.AsArray(0).TypeCode = 5001 Then
                If Not IsNumeric(MyResBuffEntry.AsArray(0).Value) Then Return 0
                Return CDbl(MyResBuffEntry.AsArray(0).Value)
            ElseIf MyResBuffEntry.AsArray(0).TypeCode = 5005 Then
                If MyResBuffEntry.AsArray(0).Value <> "" Then Return CDbl(MyResBuffEntry.AsArray(0).Value)
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Same lookup as GetResBuffReal, but for Integer and returning DefaultValue instead of 0. CInt
    ''' rounds a fractional value to the nearest integer, with ties going to the even one.
    ''' </summary>
    Public Function GetResBuffInteger(MyResBuff As ResultBuffer, FieldName As String, DefaultValue As Integer) As Integer
        Dim MyResBuffEntry = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If MyResBuffEntry IsNot Nothing Then
            If MyResBuffEntry.AsArray(0).TypeCode = 5003 Then
                If Not IsNumeric(MyResBuffEntry.AsArray(0).Value) Then Return DefaultValue
                Return CInt(MyResBuffEntry.AsArray(0).Value)
            ElseIf MyResBuffEntry.AsArray(0).TypeCode = 5005 Then
                If MyResBuffEntry.AsArray(0).Value <> "" Then Return CInt(MyResBuffEntry.AsArray(0).Value)
            End If
        End If
        Return DefaultValue
    End Function

    ''' <summary>
    ''' Only the entry's type code decides the result: 5021 gives True and 5019 gives False, and the
    ''' stored value is not read. Anything else, or a missing group, returns DefaultValue.
    ''' </summary>
    Public Function GetResBuffBoolean(MyResBuff As ResultBuffer, FieldName As String, DefaultValue As Boolean) As Boolean
        Dim MyResBuffEntry = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If MyResBuffEntry IsNot Nothing Then
            If MyResBuffEntry.AsArray(0).TypeCode = 5021 Then
                Return True
            ElseIf MyResBuffEntry.AsArray(0).TypeCode = 5019 Then
                Return False
            End If
        End If
        Return DefaultValue
    End Function

    ''' <summary>
    ''' Values with codes 5003 and 5001 are rounded to RoundPrecision places; code 5005 text is
    ''' copied unrounded. The box is never left empty, so the later CDbl calls on it have text to
    ''' convert.
    ''' </summary>
    Public Sub SetControlText(MyResBuff As ResultBuffer, FieldName As String, Mycontrol As TextBox, RoundPrecision As Integer)
        Dim MyResBuffEntry = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If MyResBuffEntry IsNot Nothing Then
            If MyResBuffEntry.AsArray(0).TypeCode = 5003 Or MyResBuffEntry.AsArray(0).TypeCode = 5001 Then
                Mycontrol.Text = Math.Round(MyResBuffEntry.AsArray(0).Value, RoundPrecision).ToString
            End If
            If MyResBuffEntry.AsArray(0).TypeCode = 5005 Then
                If MyResBuffEntry.AsArray(0).Value <> "" Then Mycontrol.Text = MyResBuffEntry.AsArray(0).Value
            End If
        End If
        If Mycontrol.Text = "" Then Mycontrol.Text = "0"
    End Sub

    ''' <summary>
    ''' Only type code 5021 changes the box, which takes the entry's value; any other code, or a
    ''' missing group, leaves it as it was.
    ''' </summary>
    Public Sub SetCheckBox(MyResBuff As ResultBuffer, FieldName As String, Mycontrol As CheckBox)
        Dim MyResBuffEntry = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If MyResBuffEntry IsNot Nothing Then
            If MyResBuffEntry.AsArray(0).TypeCode = 5021 Then Mycontrol.Checked = MyResBuffEntry.AsArray(0).Value
        End If
    End Sub

    ''' <summary>
    ''' Builds a new buffer using the group names that SetInitialValues reads for the boxes, check
    ''' boxes and options. Grades go through the Grade property, so an unedited grade keeps its full
    ''' precision. Text boxes are converted with CDbl, which needs every box to hold a number.
    ''' </summary>
    Public Function getInitialValues() As ResultBuffer
        '****** Routine to gather all Dialog Box Values
        Dim MyResBuff As New ResultBuffer

        GetControlText(MyResBuff, "GT:Block_1_Elevation", txtElev1)
        ceResultBuffer.AddDecimalToResult(MyResBuff, "GT:Block_1_2_Grade", Grade1_2Field.Grade)
        GetControlText(MyResBuff, "GT:Block_1_2_Delta", txtDelta1_2)
        GetControlText(MyResBuff, "GT:Block_1_2_Distance", txtDist1_2)

        GetControlText(MyResBuff, "GT:Block_2_Elevation", txtElev2)
        ceResultBuffer.AddDecimalToResult(MyResBuff, "GT:Block_2_3_Grade", Grade2_3Field.Grade)
        GetControlText(MyResBuff, "GT:Block_2_3_Delta", txtDelta2_3)
        GetControlText(MyResBuff, "GT:Block_2_3_Distance", txtDist2_3)

        GetControlText(MyResBuff, "GT:Block_3_Elevation", txtElev3)

        GetControlText(MyResBuff, "GT:LeaderLength", txtLeaderLength)
        GetControlText(MyResBuff, "GT:LeaderArrow", txtLeaderArrow)
        GetControlText(MyResBuff, "GT:TextSize", txtTextSize)

        GetCheckBox(MyResBuff, "GT:LabelGrade", chkLabelGrade)
        GetCheckBox(MyResBuff, "GT:ShowPercent", chkAppendPct)
        GetCheckBox(MyResBuff, "GT:ShowAtSymbol", chkShowAtSymbol)
        GetCheckBox(MyResBuff, "GT:ShowDelta", chkShowDelta)
        GetCheckBox(MyResBuff, "GT:ShowDistance", chkShowDistance)
        Dim strGradeOption As String
        ' Each option name written here matches a case in SetInitialValues.
        If rbHoldGrade.Checked Then
            strGradeOption = "Hold Grade"
        End If
        If rbHoldDelta.Checked Then
            strGradeOption = "Hold Delta"
        End If
        If rbHoldDistance.Checked Then
            strGradeOption = "Hold Distance"
        End If
        If rbInterpolate.Checked Then
            strGradeOption = "Interpolate"
        End If
        If rbNoBreak.Checked Then
            strGradeOption = "No Break"
        End If
        If rbHoldElevation.Checked Then
            strGradeOption = "Hold Elevation"
        End If
        ceResultBuffer.AddStringToResult(MyResBuff, "GT:GradeOption", strGradeOption)
        ' isPL records whether distances come from an entity rather than the linear option.
        If rbDistanceEntity.Checked Then
            ceResultBuffer.AddBooleanToResult(MyResBuff, "GT:isPL", True)
        Else
            ceResultBuffer.AddBooleanToResult(MyResBuff, "GT:isPL", False)
        End If
        ' ReturnCode tells the caller which action hid the form.
        ceResultBuffer.AddStringToResult(MyResBuff, "ReturnCode", ReturnMethod)
        ceResultBuffer.AddBooleanToResult(MyResBuff, "GT:Block_2_Location_fixed", Block_2_Location_fixed)
        ' The combo text is read at this point, so a name typed or picked since loading is the one
        ' returned.
        SelectedPointGroup = cboPointGroup.Text
        ceResultBuffer.AddStringToResult(MyResBuff, "SelectedPointGroup", SelectedPointGroup)

        Return MyResBuff

    End Function

    ''' <summary>
    ''' CDbl throws on text that is not a number, which is why cmdClose checks the boxes before
    ''' collecting them.
    ''' </summary>
    Public Sub GetControlText(ByRef MyResBuff As ResultBuffer, FieldName As String, Mycontrol As TextBox)
        ceResultBuffer.AddDecimalToResult(MyResBuff, FieldName, CDbl(Mycontrol.Text))
    End Sub

    Public Sub GetCheckBox(ByRef MyResBuff As ResultBuffer, FieldName As String, Mycontrol As CheckBox)
        ceResultBuffer.AddBooleanToResult(MyResBuff, FieldName, Mycontrol.Checked)
    End Sub
    Private Sub cmdUpdate_Click(sender As Object, e As EventArgs) Handles cmdUpdate.Click
    End Sub
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        ' Checks that every number box holds a number, collects the values, stores the form's left
        ' and top under the current user's registry key as DWORD values x and y, and then hides
        ' the form with EXIT.
        Dim objRegKey = Microsoft.Win32.Registry.CurrentUser
        ' Nothing is read back while any box holds text that is not a number; the dialog stays open.
        If Not (BoxesHoldNumbers() AndAlso IsNumeric(txtLeaderLength.Text) AndAlso IsNumeric(txtLeaderArrow.Text) AndAlso IsNumeric(txtTextSize.Text)) Then Exit Sub
        Dim MyResBuff As ResultBuffer = getInitialValues()
        ' CreateSubKey opens the key, or creates it when it is absent.
        Dim myReg = objRegKey.CreateSubKey("Software\Civil Essentials\Grade Tool")
        If myReg IsNot Nothing Then
            ' The position is saved only through this button; the pick and other actions hide the
            ' form without saving it.
            myReg.SetValue("x", Me.Left, Microsoft.Win32.RegistryValueKind.DWord)
            myReg.SetValue("y", Me.Top, Microsoft.Win32.RegistryValueKind.DWord)
            myReg.Close()
        End If
        ReturnMethod = "EXIT"
        ' Hiding rather than closing keeps the form and its values alive for getInitialValues.
        Me.Hide()

    End Sub
    ''' <summary>
    ''' Each pick button only records its code and hides the form; no values are checked or
    ''' recalculated first.
    ''' </summary>
    Private Sub cmdPick1_Click(sender As Object, e As EventArgs) Handles cmdPick1.Click
        ReturnMethod = "PICK1"
        Me.Hide()

    End Sub
    Private Sub cmdPick2_Click(sender As Object, e As EventArgs) Handles cmdPick2.Click
        ReturnMethod = "PICK2"
        Me.Hide()
    End Sub
    Private Sub cmdPick3_Click(sender As Object, e As EventArgs) Handles cmdPick3.Click
        ReturnMethod = "PICK3"
        Me.Hide()
    End Sub
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ReturnMethod = "PICKREFERENCELINE"
        Me.Hide()
    End Sub
    ''' <summary>
    ''' CheckedChanged fires both for the radio being cleared and for the one being set, so only the
    ''' newly checked radio acts.
    ''' </summary>
    Private Sub rbDistanceEntity_CheckedChanged(sender As Object, e As EventArgs) Handles rbDistanceEntity.CheckedChanged
        If rbDistanceEntity.Checked Then
            ReturnMethod = "PICKREFERENCELINE"
            Me.Hide()
        End If

    End Sub

    Private Sub rbDistanceLinear_CheckedChanged(sender As Object, e As EventArgs) Handles rbDistanceLinear.CheckedChanged
        If rbDistanceLinear.Checked Then
            ReturnMethod = "REMOVEREFERENCELINE"
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' A grades request needs the point-3 fields, so a two-point option is switched to Hold
    ''' Distance first. That radio's handler opens and seeds those fields before the form hides.
    ''' </summary>
    Private Sub cmdGrades_Click(sender As Object, e As EventArgs) Handles cmdGrades.Click
        If rbHoldGrade.Checked Or rbNoBreak.Checked Or rbHoldDelta.Checked Then
            rbHoldDistance.Checked = True
        End If
        ReturnMethod = "GRADES"
        Me.Hide()
    End Sub
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim mydb As Autodesk.AutoCAD.DatabaseServices.Database
        mydb = ceDatabase.GetCurDwg()
        Try
            Dim helpfile As String
            ' Any exception from finding the help file or showing its topic ends the click, and no
            ' help is shown.
            helpfile = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", mydb, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, helpfile, "grade-tool.htm")
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    Private Sub cmdReset_Click(sender As Object, e As EventArgs) Handles cmdReset.Click

    End Sub
    ''' <summary>
    ''' The two-point options collapse the point-3 fields. The visibility test makes this happen
    ''' only while they are open, so switching between two-point options does not collapse again.
    ''' </summary>
    Private Sub rbHoldDelta_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldDelta.CheckedChanged
        If rbHoldDelta.Checked Then
            If txtElev3.Visible Then CloseFields2_3()
        End If

    End Sub

    Private Sub rbHoldGrade_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldGrade.CheckedChanged
        If rbHoldGrade.Checked Then
            If txtElev3.Visible Then CloseFields2_3()
        End If
    End Sub

    ''' <summary>
    ''' Hold Distance and Hold Elevation both open the point-3 fields through HoldElevation.
    ''' </summary>
    Private Sub rbHoldDistance_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldDistance.CheckedChanged
        If rbHoldDistance.Checked Then
            HoldElevation()
        End If

    End Sub

    Private Sub rbNoBreak_CheckedChanged(sender As Object, e As EventArgs) Handles rbNoBreak.CheckedChanged
        If rbNoBreak.Checked Then
            If txtElev3.Visible Then CloseFields2_3()
        End If

    End Sub
    Private Sub rbHoldElevation_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldElevation.CheckedChanged
        If rbHoldElevation.Checked Then HoldElevation()
    End Sub

    Private Sub rbInterpolate_CheckedChanged(sender As Object, e As EventArgs) Handles rbInterpolate.CheckedChanged
        If rbInterpolate.Checked Then Interpolate()
    End Sub

    ''' <summary>
    ''' Shows the point-3 fields and sets both segments to one grade, from point 1 to point 3 over
    ''' Original_Distance, rounded to SlopeRounding places. Example: Elev1 100, Elev2 102, Elev3 0,
    ''' Original_Distance 50, Dist1_2 50, Default_Distance 10. Elev3 becomes 102, the grade is 4,
    ''' Dist1_2 is 10 and Dist2_3 is 40. Delta1_2 is 0.4, Elev2 becomes 100.4, Delta2_3 is 1.6 and
    ''' Elev3 is 102.
    ''' </summary>
    Private Sub Interpolate()
        ' Nothing is recalculated while any box holds text that is not a number.
        If Not BoxesHoldNumbers() Then Exit Sub
        Dim Elev1 As Double = txtElev1.Text
        Dim Dist1_2 As Double = txtDist1_2.Text
        Dim Delta1_2 As Double = txtDelta1_2.Text
        Dim Elev2 As Double = txtElev2.Text
        Dim Dist2_3 As Double = txtDist2_3.Text
        Dim Delta2_3 As Double = txtDelta2_3.Text
        Dim Elev3 As Double = txtElev3.Text

        Dim Grade1_2 As Double = Grade1_2Field.Grade
        Dim Grade2_3 As Double = Grade2_3Field.Grade

        txtDist2_3.Visible = True
        lblDist2_3.Visible = True
        txtDelta2_3.Visible = True
        lblDelta2_3.Visible = True
        Grade2_3Field.Visible = True
        txtElev3.Visible = True
        lblElev3.Visible = True
        cmdPick3.Visible = True

        ' This copy is overwritten at the end; the Elev3 read into the local above is what feeds
        ' the grade.
        txtElev3.Text = txtElev2.Text
        ' Segment 2-3 distance is derived as the remainder of the total in this mode, so its box
        ' is not typed into.
        txtDist2_3.Enabled = False
        If Block_2_Location_fixed Then
            txtDist1_2.Enabled = False
            cmdOptions.Visible = False
        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True
        End If
        ' Segment 2-3 grade follows segment 1-2 in this mode, so its box is disabled.
        txtGrade2_3.Enabled = False
        ' A distance equal to the full total means point 2 sits at point 3, as after
        ' CloseFields2_3.
        If Dist1_2 = Original_Distance Then Dist1_2 = Default_Distance
        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
        Dist2_3 = Original_Distance - Dist1_2
        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString

        ' A zero end elevation marks collapsed fields, so the old end elevation, now held by point
        ' 2, is used instead.
        If Elev3 = 0 Then Elev3 = Elev2

        Dim Delev As Double = Elev3 - Elev1
        ' The grade is rounded before use, so the recomputed Elev3 can differ from the entered one
        ' by the rounding error times the distance.
        Dim l_Grade As Double = Math.Round(Delev / Original_Distance * 100, SlopeRounding)
        Grade1_2 = l_Grade
        Grade2_3 = l_Grade


        Grade1_2Field.Grade = Grade1_2
        Grade2_3Field.Grade = Grade2_3

        Delta1_2 = Dist1_2 * (Grade1_2 / 100)
        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
        Elev2 = Elev1 + Delta1_2
        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
        Delta2_3 = Dist2_3 * (Grade2_3 / 100)
        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
        Elev3 = Elev2 + Delta2_3
        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString

    End Sub
    ''' <summary>
    ''' Shows the point-3 fields. When Elev3 is 0, as after collapsing, it seeds point 2 from
    ''' Default_Distance and Default_Grade and makes the old end elevation the new Elev3. Example:
    ''' Elev1 100, Elev2 102, Original_Distance 50, Default_Distance 10, Default_Grade 2. These give
    ''' Delta1_2 0.2, Elev2 100.2, Dist2_3 40, Delta2_3 1.8 and Grade2_3 4.5. With Elev3 already
    ''' non-zero, only visibility and enabling change.
    ''' </summary>
    Private Sub HoldElevation()
        ' Nothing is recalculated while any box holds text that is not a number.
        If Not BoxesHoldNumbers() Then Exit Sub

        Dim Elev1 As Double = txtElev1.Text
        Dim Dist1_2 As Double = txtDist1_2.Text
        Dim Delta1_2 As Double = txtDelta1_2.Text
        Dim Elev2 As Double = txtElev2.Text
        Dim Dist2_3 As Double = txtDist2_3.Text
        Dim Delta2_3 As Double = txtDelta2_3.Text
        Dim Elev3 As Double = txtElev3.Text

        Dim Grade1_2 As Double = Grade1_2Field.Grade
        Dim Grade2_3 As Double = Grade2_3Field.Grade

        txtDist2_3.Visible = True
        lblDist2_3.Visible = True
        txtDelta2_3.Visible = True
        lblDelta2_3.Visible = True
        Grade1_2Field.Visible = True
        Grade2_3Field.Visible = True
        txtElev3.Visible = True
        lblElev3.Visible = True
        cmdPick3.Visible = True
        txtDist2_3.Enabled = False
        If Block_2_Location_fixed Then
            txtDist1_2.Enabled = False
            cmdOptions.Visible = False
        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True
        End If
        ' Unlike in Interpolate, the segment 2-3 grade stays editable here.
        txtGrade2_3.Enabled = True

        If Elev3 = 0 Then
            Elev3 = Elev2
            txtElev3.Text = txtElev2.Text

            Dist1_2 = Default_Distance
            txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding)
            Grade1_2 = Default_Grade
            Grade1_2Field.Grade = Grade1_2

            Delta1_2 = Dist1_2 * (Grade1_2 / 100)
            txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
            Elev2 = Elev1 + Delta1_2
            txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
            Dist2_3 = Original_Distance - Dist1_2
            txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
            Delta2_3 = Elev3 - Elev2
            txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
            ' Grade2_3 is not rounded; the Grade setter keeps the full value and shows the
            ' extra-digit labels when they are needed.
            Grade2_3 = Delta2_3 / Dist2_3 * 100
            Grade2_3Field.Grade = Grade2_3
        End If

    End Sub
    ''' <summary>
    ''' Collapses to two points: point 2 takes point 3's elevation at the full distance, and segment
    ''' 2-3 is zeroed and hidden. Example: Elev1 100, Elev3 101.5 and Original_Distance 50 give
    ''' Delta1_2 1.5 and Grade1_2 3.
    ''' </summary>
    Private Sub CloseFields2_3()
        ' Nothing is recalculated while any box holds text that is not a number.
        If Not BoxesHoldNumbers() Then Exit Sub

        ' Saved before the values are replaced, so HoldElevation can later restore the segment 1-2
        ' distance and grade the user last had.
        Default_Distance = txtDist1_2.Text
        Default_Grade = Grade1_2Field.Grade

        Dim Elev1 As Double = txtElev1.Text
        Dim Dist1_2 As Double = txtDist1_2.Text
        Dim Delta1_2 As Double = txtDelta1_2.Text
        Dim Elev2 As Double = txtElev2.Text
        Dim Dist2_3 As Double = txtDist2_3.Text
        Dim Delta2_3 As Double = txtDelta2_3.Text
        Dim Elev3 As Double = txtElev3.Text

        Dim Grade1_2 As Double = Grade1_2Field.Grade
        Dim Grade2_3 As Double = Grade2_3Field.Grade

        ' A fixed point 2 is released here, and the full distance switches to the buffer's 1-3
        ' distance.
        If Block_2_Location_fixed Then
            Block_2_Location_fixed = False
            Original_Distance = Distance_1_3
        End If

        Elev2 = Elev3
        txtElev2.Text = txtElev3.Text
        Dist1_2 = Original_Distance
        Delta1_2 = Elev2 - Elev1
        Grade1_2 = Delta1_2 / Dist1_2 * 100
        Dist2_3 = 0
        Delta2_3 = 0
        Grade2_3 = 0
        Elev3 = 0

        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
        Grade1_2Field.Grade = Grade1_2

        txtDist2_3.Text = "0"
        txtDelta2_3.Text = "0"
        Grade2_3Field.Grade = 0
        ' The 0 written here is what HoldElevation and Interpolate read as collapsed fields.
        txtElev3.Text = "0"

        txtDist2_3.Visible = False
        lblDist2_3.Visible = False
        txtDelta2_3.Visible = False
        lblDelta2_3.Visible = False
        Grade2_3Field.Visible = False
        txtElev3.Visible = False
        lblElev3.Visible = False
        cmdPick3.Visible = False
        ' Segment 1-2 now spans the whole distance, so its distance box is locked.
        txtDist1_2.Enabled = False
        cmdOptions.Visible = False

    End Sub
    ''' <summary>
    ''' TextChanged fires for text written by code too, so loading and recalculation also set the
    ''' flag; RecalcFields clears it again after its own writes.
    ''' </summary>
    Private Sub txtElev1_TextChanged(sender As Object, e As EventArgs) Handles txtElev1.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtDist1_2_TextChanged(sender As Object, e As EventArgs) Handles txtDist1_2.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtDelta1_2_TextChanged(sender As Object, e As EventArgs) Handles txtDelta1_2.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtGrade1_2_TextChanged(sender As Object, e As EventArgs) Handles txtGrade1_2.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtElev2_TextChanged(sender As Object, e As EventArgs) Handles txtElev2.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtDist2_3_TextChanged(sender As Object, e As EventArgs) Handles txtDist2_3.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtDelta2_3_TextChanged(sender As Object, e As EventArgs) Handles txtDelta2_3.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtGrade2_3_TextChanged(sender As Object, e As EventArgs) Handles txtGrade2_3.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtElev3_TextChanged(sender As Object, e As EventArgs) Handles txtElev3.TextChanged
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Enter commits the box. The key press is suppressed so the box receives no character from it,
    ''' and the recalculation runs keyed by this box's name.
    ''' </summary>
    Private Sub txtElev1_KeyDown(sender As Object, e As KeyEventArgs) Handles txtElev1.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtElev1"
            RecalcFields()
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box also commits it. After an Enter commit the flag is already clear, so this
    ''' call does nothing unless the text changed again.
    ''' </summary>
    Private Sub txtElev1_LostFocus(sender As Object, e As EventArgs) Handles txtElev1.LostFocus
        WhichField = "txtElev1"
        RecalcFields()
    End Sub

    Private Sub txtElev2_KeyDown(sender As Object, e As KeyEventArgs) Handles txtElev2.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtElev2"
            RecalcFields()
        End If
    End Sub

    Private Sub txtElev2_LostFocus(sender As Object, e As EventArgs) Handles txtElev2.LostFocus
        WhichField = "txtElev2"
        RecalcFields()
    End Sub

    Private Sub txtElev3_KeyDown(sender As Object, e As KeyEventArgs) Handles txtElev3.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtElev3"
            RecalcFields()
        End If
    End Sub

    Private Sub txtElev3_LostFocus(sender As Object, e As EventArgs) Handles txtElev3.LostFocus
        WhichField = "txtElev3"
        RecalcFields()
    End Sub

    Private Sub txtDist1_2_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDist1_2.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtDist1_2"
            RecalcFields()
        End If
    End Sub

    Private Sub txtDist1_2_LostFocus(sender As Object, e As EventArgs) Handles txtDist1_2.LostFocus
        WhichField = "txtDist1_2"
        RecalcFields()
    End Sub

    ''' <summary>
    ''' The segment 2-3 distance box is normally disabled while those fields show. If it is
    ''' committed, the hold and interpolate branches only show a message.
    ''' </summary>
    Private Sub txtDist2_3_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDist2_3.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtDist2_3"
            RecalcFields()
        End If
    End Sub

    Private Sub txtDist2_3_LostFocus(sender As Object, e As EventArgs) Handles txtDist2_3.LostFocus
        WhichField = "txtDist2_3"
        RecalcFields()
    End Sub

    Private Sub txtDelta1_2_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDelta1_2.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtDelta1_2"
            RecalcFields()
        End If
    End Sub

    Private Sub txtDelta1_2_LostFocus(sender As Object, e As EventArgs) Handles txtDelta1_2.LostFocus
        WhichField = "txtDelta1_2"
        RecalcFields()
    End Sub

    Private Sub txtDelta2_3_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDelta2_3.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtDelta2_3"
            RecalcFields()
        End If
    End Sub

    Private Sub txtDelta2_3_LostFocus(sender As Object, e As EventArgs) Handles txtDelta2_3.LostFocus
        WhichField = "txtDelta2_3"
        RecalcFields()
    End Sub

    Private Sub txtGrade1_2_KeyDown(sender As Object, e As KeyEventArgs) Handles txtGrade1_2.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtGrade1_2"
            RecalcFields()
        End If
    End Sub

    Private Sub txtGrade1_2_LostFocus(sender As Object, e As EventArgs) Handles txtGrade1_2.LostFocus
        WhichField = "txtGrade1_2"
        RecalcFields()
    End Sub

    Private Sub txtGrade2_3_KeyDown(sender As Object, e As KeyEventArgs) Handles txtGrade2_3.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtGrade2_3"
            RecalcFields()
        End If
    End Sub

    Private Sub txtGrade2_3_LostFocus(sender As Object, e As EventArgs) Handles txtGrade2_3.LostFocus
        WhichField = "txtGrade2_3"
        RecalcFields()
    End Sub
    ''' <summary>
    ''' True when every elevation, distance, delta and grade box holds a number.
    ''' </summary>
    Private Function BoxesHoldNumbers() As Boolean
        Return IsNumeric(txtElev1.Text) AndAlso IsNumeric(txtElev2.Text) AndAlso IsNumeric(txtElev3.Text) _
            AndAlso IsNumeric(txtDist1_2.Text) AndAlso IsNumeric(txtDelta1_2.Text) _
            AndAlso IsNumeric(txtDist2_3.Text) AndAlso IsNumeric(txtDelta2_3.Text) _
            AndAlso IsNumeric(txtGrade1_2.Text) AndAlso IsNumeric(txtGrade2_3.Text)
    End Function

    ''' <summary>
    ''' Rederives dependent values from the box named in WhichField, in the branch for the checked
    ''' option. Every value is read from the boxes first, and grades are read through GradeClass.
    ''' Each result is written back rounded, while the locals keep full precision for the next step.
    ''' Grades are percent, so a delta equals the distance times the grade over 100.
    ''' </summary>
    Private Sub RecalcFields()
        If IsDirty Then
            ' Nothing is recalculated while any box holds text that is not a number.
            If Not BoxesHoldNumbers() Then Exit Sub
            IsDirty = False
            Dim Elev1 As Double = txtElev1.Text
            Dim Dist1_2 As Double = txtDist1_2.Text
            Dim Delta1_2 As Double = txtDelta1_2.Text
            Dim Elev2 As Double = txtElev2.Text
            Dim Dist2_3 As Double = txtDist2_3.Text
            Dim Delta2_3 As Double = txtDelta2_3.Text
            Dim Elev3 As Double = txtElev3.Text

            Dim Grade1_2 As Double = Grade1_2Field.Grade
            Dim Grade2_3 As Double = Grade2_3Field.Grade

            '****** Recalc Section for Grade Breaks (ignore delta 2_3 and grade 2_3 fields)

            If rbHoldGrade.Checked Or rbNoBreak.Checked Or rbHoldDelta.Checked Then
                ' The two-point options behave alike here: segment 1-2 keeps its distance. An
                ' edited elevation or delta sets the other one and the grade, and an edited grade
                ' sets the delta and Elev2. Example: Dist1_2 50 with grade 2 gives Delta1_2 1, so
                ' Elev2 is one above Elev1.
                Select Case WhichField
                    Case "txtElev1"
                        ' Changing Elev1 keeps Delta1_2, so point 2 moves with it and the grade is
                        ' unchanged.
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                    Case "txtDist1_2"
                        MsgBox("Changed Dist 1 to 2 on no break, hold grade, hold delta ")
                    Case "txtDelta1_2"
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Grade1_2 = Delta1_2 / Dist1_2 * 100
                        Grade1_2Field.Grade = Grade1_2

                    Case "txtGrade1_2"
                        ' Grade1_2 was read above through the Grade property, which uses the typed text only
                        ' when the user changed it.
                        Grade1_2Field.Grade = Grade1_2
                        Delta1_2 = Grade1_2 / 100 * Dist1_2
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                    Case "txtElev2"
                        Delta1_2 = Elev2 - Elev1
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Grade1_2 = Delta1_2 / Dist1_2 * 100
                        Grade1_2Field.Grade = Grade1_2
                End Select
            End If

            '****** Recalc Section for Breaks  that hold distance and/or elev
            If rbHoldDistance.Checked Or rbHoldElevation.Checked Then
                ' Segment 1-2 edits recompute Elev2, then the helper refits segment 2-3 from Elev2
                ' to the unchanged Elev3, so point 3 holds its elevation. Example of a distance
                ' edit: Original_Distance 50, Dist1_2 20, Grade1_2 2, Elev1 100, Elev3 103. This
                ' gives Delta1_2 0.4, Elev2 100.4, Dist2_3 30, Delta2_3 2.6 and Grade2_3 about
                ' 8.6667.
                Select Case WhichField
                    Case "txtElev1"
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case "txtDist1_2"
                        Delta1_2 = Dist1_2 * (Grade1_2 / 100)
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Dist2_3 = Original_Distance - Dist1_2
                        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case "txtDelta1_2"
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Grade1_2 = Delta1_2 / Dist1_2 * 100
                        Grade1_2Field.Grade = Grade1_2
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case "txtGrade1_2"
                        Grade1_2Field.Grade = Grade1_2
                        Delta1_2 = Grade1_2 / 100 * Dist1_2
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case "txtElev2"
                        Delta1_2 = Elev2 - Elev1
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Grade1_2 = Delta1_2 / Dist1_2 * 100
                        Grade1_2Field.Grade = Grade1_2
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case "txtDist2_3"
                        MsgBox("Distance 2 3 changed")
                    ' Segment 2-3 edits move point 3 and leave point 2 and segment 1-2 as they
                    ' are.
                    Case "txtDelta2_3"
                        Grade2_3 = Delta2_3 / Dist2_3 * 100
                        Elev3 = Elev2 + Delta2_3
                        Grade2_3Field.Grade = Grade2_3
                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString
                    Case "txtGrade2_3"
                        Grade2_3Field.Grade = Grade2_3
                        Delta2_3 = Dist2_3 * (Grade2_3 / 100)
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                        Elev3 = Elev2 + Delta2_3
                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString
                    Case "txtElev3"
                        Delta2_3 = Elev3 - Elev2
                        Grade2_3 = Delta2_3 / Dist2_3 * 100
                        Grade2_3Field.Grade = Grade2_3
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                End Select
            End If


            '****** Recalc section for Interpolate
            If rbInterpolate.Checked Then

                ' A single grade from Elev1 to Elev3 over the full distance, rounded to
                ' SlopeRounding and taken from the values before the edit branch runs. Only the
                ' Elev1 and Elev3 cases use it.
                Dim Delev As Double = Elev3 - Elev1
                Dim l_Grade As Double = Math.Round(Delev / Original_Distance * 100, SlopeRounding)

                Select Case WhichField
                    Case "txtElev1"
                        ' An Elev1 edit regrades both segments to that single grade and works
                        ' forward to Elev2 and Elev3.
                        Grade1_2 = l_Grade
                        Grade2_3 = l_Grade
                        Grade1_2Field.Grade = Grade1_2
                        Grade2_3Field.Grade = Grade2_3
                        Delta1_2 = Grade1_2 / 100 * Dist1_2
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Delta2_3 = Dist2_3 * (Grade2_3 / 100)
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                        Elev3 = Elev2 + Delta2_3
                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString
                    Case "txtDist1_2"
                        Delta1_2 = Dist1_2 * (Grade1_2 / 100)
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Dist2_3 = Original_Distance - Dist1_2
                        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case "txtDelta1_2"
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        ' A delta edit keeps the grade and solves for the distance that gives that
                        ' delta, moving point 2 along the fixed total. For example, Delta1_2 0.6
                        ' at grade 4 gives Dist1_2 15 and Dist2_3 35 out of 50.
                        Dist1_2 = Delta1_2 / (Grade1_2 / 100)
                        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
                        Dist2_3 = Original_Distance - Dist1_2
                        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
                        Delta2_3 = Elev3 - Elev2
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                        Grade2_3 = Delta2_3 / Dist2_3 * 100
                        Grade2_3Field.Grade = Grade2_3

                    Case "txtGrade1_2"
                        Grade1_2Field.Grade = Grade1_2
                        Delta1_2 = Grade1_2 / 100 * Dist1_2
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        ' Grade 2-3 is made equal to grade 1-2, so the line stays at a single
                        ' grade.
                        Grade2_3 = Grade1_2
                        Grade2_3Field.Grade = Grade2_3
                        Delta2_3 = Grade2_3 / 100 * Dist2_3
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                        Elev3 = Elev2 + Delta2_3
                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString

                    Case "txtElev2"
                        Delta1_2 = Elev2 - Elev1
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        ' Works like a delta edit: Elev2 fixes the delta, and the held grade gives
                        ' the distance.
                        Dist1_2 = Delta1_2 / (Grade1_2 / 100)
                        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
                        Dist2_3 = Original_Distance - Dist1_2
                        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
                        Delta2_3 = Elev3 - Elev2
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString

                    Case "txtDist2_3"
                        MsgBox("Distance 2 3 changed")
                    Case "txtDelta2_3"
                        ' A delta 2-3 edit works backward from the fixed Elev3: first Elev2, then
                        ' Dist2_3 at the held grade, then the remaining Dist1_2, and finally
                        ' Elev1.
                        Elev2 = Elev3 - Delta2_3
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Dist2_3 = Delta2_3 / (Grade2_3 / 100)
                        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
                        Dist1_2 = Original_Distance - Dist2_3
                        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
                        Delta1_2 = Grade1_2 / 100 * Dist1_2
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev1 = Elev2 - Delta1_2
                        txtElev1.Text = Math.Round(Elev1, ElevRounding).ToString
                    Case "txtGrade2_3"
                        MsgBox("Grade 2 3 changed")
                    Case "txtElev3"
                        ' An Elev3 edit regrades both segments and works backward from Elev3 to
                        ' Elev2 and then Elev1, keeping both distances.
                        Grade1_2 = l_Grade
                        Grade2_3 = l_Grade
                        Grade1_2Field.Grade = Grade1_2
                        Grade2_3Field.Grade = Grade2_3
                        Delta2_3 = Grade2_3 / 100 * Dist2_3
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                        Elev2 = Elev3 - Delta2_3
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Delta1_2 = Dist1_2 * (Grade1_2 / 100)
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev1 = Elev2 - Delta1_2
                        txtElev1.Text = Math.Round(Elev1, ElevRounding).ToString
                End Select
            End If

            ' The writes above raised TextChanged and set the flag again; clearing it here stops
            ' the next focus loss from recalculating unchanged values.
            IsDirty = False

        End If

    End Sub

    ''' <summary>
    ''' Parameters are passed by value, so the Elev3 assigned here changes only the local copy; the
    ''' result reaches the form through the two text boxes.
    ''' </summary>
    Private Sub Recalc_Elev3_using_Elev2_and_Grade_2_3(Elev2 As Double, Grade2_3 As Double, Dist2_3 As Double, Elev3 As Double)
        Dim Delta2_3 As Double = Dist2_3 * (Grade2_3 / 100)
        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
        Elev3 = Elev2 + Delta2_3
        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString
    End Sub

    ''' <summary>
    ''' Writes Delta2_3 from the two elevations and the matching grade over Dist2_3, and leaves
    ''' txtElev3 as it is. Example: Elev2 100.4, Elev3 103 and Dist2_3 30 give 2.6 and 8.6667
    ''' percent. A zero Dist2_3 makes the Double division non-finite rather than raising an error.
    ''' </summary>
    Private Sub Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2 As Double, Dist2_3 As Double, Elev3 As Double)
        Dim Delta2_3 As Double = Elev3 - Elev2
        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
        Dim Grade2_3 As Double = Delta2_3 / Dist2_3 * 100
        Grade2_3Field.Grade = Grade2_3
    End Sub

    Private Sub chkLabelGrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkLabelGrade.CheckedChanged
        GradeFieldsEnableOrDisable()
    End Sub

    ''' <summary>
    ''' Each labelling option and leader control follows the Label Grade box: enabled when it is
    ''' checked and disabled otherwise.
    ''' </summary>
    Private Sub GradeFieldsEnableOrDisable()

        chkAppendPct.Enabled = chkLabelGrade.Checked
        chkShowDistance.Enabled = chkLabelGrade.Checked
        chkShowAtSymbol.Enabled = chkLabelGrade.Checked
        chkShowDelta.Enabled = chkLabelGrade.Checked

        txtLeaderLength.Enabled = chkLabelGrade.Checked
        txtLeaderArrow.Enabled = chkLabelGrade.Checked
        txtTextSize.Enabled = chkLabelGrade.Checked
        lblLeaderLength.Enabled = chkLabelGrade.Checked
        lblLeaderArrow.Enabled = chkLabelGrade.Checked
        lblTextSize.Enabled = chkLabelGrade.Checked
    End Sub

    ''' <summary>
    ''' Fills the point group list from the active Civil 3D document through its COM interface. The
    ''' _All Points group is left out, and the names are sorted with ArrayList's default comparer.
    ''' </summary>
    Private Sub frmGradeTool_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim mypts As New ArrayList
        Dim PMLDoc As Autodesk.AECC.Interop.UiLand.AeccDocument
        PMLDoc = ceApp.AeccCOMApp.ActiveDocument
        For Each pointgroup As Autodesk.AECC.Interop.Land.AeccPointGroup In PMLDoc.PointGroups
            If pointgroup.Name <> "_All Points" Then mypts.Add(pointgroup.Name)
        Next
        mypts.Sort()
        For Each pointgroup As String In mypts
            cboPointGroup.Items.Add(pointgroup)
        Next
    End Sub

    ''' <summary>
    ''' Toggles the options group and widens or narrows the form by the group's width, so the form
    ''' returns to its earlier width when the group is hidden again.
    ''' </summary>
    Private Sub cmdOptions_Click(sender As Object, e As EventArgs) Handles cmdOptions.Click
        If gpOptions.Visible Then
            gpOptions.Visible = False
            cmdOptions.Text = ">> Options >>"
            Me.Width = Me.Width - gpOptions.Width
        Else
            gpOptions.Visible = True
            cmdOptions.Text = "<< Less <<"
            Me.Width = Me.Width + gpOptions.Width
        End If
    End Sub

End Class
