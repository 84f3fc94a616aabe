' A dialog for a grade tool that works on up to three blocks: their elevations, the distances and
' elevation changes (deltas) between them, and the grades of the two segments. The caller passes
' the stored settings in a ResultBuffer to SetInitialValues, shows the form, and reads the result
' back from getInitialValues after a button sets ReturnMethod and hides the form. Any text edit
' marks the form dirty. Enter or leaving a box then runs RecalcFields, which uses the chosen hold
' or interpolate mode to recompute the boxes that depend on that edit. The radio buttons switch
' between a two-block and a three-block layout through CloseFields2_3, HoldElevation and
' Interpolate, which share Original_Distance, Default_Distance and Default_Grade. SetInitialValues
' must run before anything else, because it creates the two grade fields that every calculation
' reads.
Option Explicit On
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmPlaceBlock
    ''' <summary>
    ''' Ties one grade text box to two labels. The grade is kept at full precision while the box
    ''' shows it rounded to a set number of decimal places, and the labels appear only when that
    ''' rounding hides digits. The form writes grades through Grade and reads them back through it,
    ''' so a box the user has not touched still yields the exact stored value.
    ''' </summary>
    Private Class GradeClass
        'this class manages the Grade fields

        Private myTextBox As TextBox
        Private myLabelBox As Label
        Private myLabelBoxb As Label
        ''' <summary>
        ''' Full-precision grade from the last Set; it is returned only while the box still shows
        ''' what Set wrote.
        ''' </summary>
        Private _Grade As Double
        ''' <summary>
        ''' Text the setter last put in the box; each read compares against it to tell whether the
        ''' user has typed over it.
        ''' </summary>
        Private _LastDisplayed As String = ""

        ''' <summary>
        ''' Number of decimal places used both for the box display and for the test that shows the
        ''' labels; it is fixed when the field is built.
        ''' </summary>
        Private _SlopeRounding

        Public Sub New(ByVal txtbox As TextBox, ByVal lblbox As Label, ByVal lblboxb As Label, ByVal SlopeRounding As Integer)
            myTextBox = txtbox
            myLabelBox = lblbox
            myLabelBoxb = lblboxb
            _SlopeRounding = SlopeRounding
        End Sub

        Public Property Grade() As Double
            Get
                ' The box text is trimmed and upper-cased before comparing. Example: with 4
                ' places, setting 2.123456 shows "2.1235". Reading while the box still holds
                ' "2.1235" returns 2.123456, but after the user types "2.5" it returns 2.5.
                If _LastDisplayed = myTextBox.Text.Trim.ToUpper Then
                    Return _Grade
                Else 'best to regenerate
                    ' Non-numeric text makes this conversion throw; RecalcFields checks every box
                    ' with IsNumeric before it reads a grade.
                    Return CType(myTextBox.Text, Double)
                End If
            End Get
            Set(ByVal value As Double)
                _Grade = value
                ' The label gets the unrounded value, so the user can see the digits the box
                ' hides.
                myLabelBox.Text = _Grade.ToString 'initially 
                myTextBox.Text = Math.Round(_Grade, _SlopeRounding).ToString
                _LastDisplayed = myTextBox.Text

                ' The labels show only when rounding changed the value. For example, 1.5 at 4
                ' places hides them and 1.23456 shows them.
                If _Grade = Math.Round(_Grade, _SlopeRounding) Then
                    myLabelBox.Visible = False
                    myLabelBoxb.Visible = False
                Else
                    myLabelBox.Visible = True
                    myLabelBoxb.Visible = True
                End If

            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                ' Reports visible when the box or the first label is shown; the second label is
                ' not checked.
                If myTextBox.Visible Or myLabelBox.Visible Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal Value As Boolean)
                myTextBox.Visible = Value

                ' Even when the field is turned on, the precision labels stay hidden for a grade
                ' that rounding leaves unchanged, so Visible = True brings them back only when
                ' they carry extra digits.
                If _Grade = Math.Round(_Grade, _SlopeRounding) Then
                    myLabelBox.Visible = False
                    myLabelBoxb.Visible = False
                Else
                    myLabelBox.Visible = Value
                    myLabelBoxb.Visible = Value
                End If

            End Set
        End Property
    End Class


    ''' <summary>
    ''' Code passed to the caller under ReturnCode by getInitialValues; each button, and the
    ''' distance radio buttons, set it just before hiding the form.
    ''' </summary>
    Private ReturnMethod As String
    ''' <summary>
    ''' Set by every TextChanged on the nine calculation boxes, including text the code writes
    ''' itself; RecalcFields does nothing while it is False.
    ''' </summary>
    Private IsDirty As Boolean
    ''' <summary>
    ''' Name of the box whose Enter key or LostFocus started the recalculation; RecalcFields picks
    ''' its case by this exact string.
    ''' </summary>
    Private WhichField As String

    ''' <summary>
    ''' Total length from block 1 to block 3. Distance edits give segment 2-3 whatever is left of
    ''' this length, so the total stays the same.
    ''' </summary>
    Private Original_Distance As Double
    ''' <summary>
    ''' Distance from block 1 at which the middle block is recreated; CloseFields2_3 saves the
    ''' current one here before collapsing the layout.
    ''' </summary>
    Private Default_Distance As Double
    Private Distance_1_3 As Double 'used when reducing down from 3 blocks to 2 blocks
    ''' <summary>
    ''' First-segment grade restored with the middle block by HoldElevation; CloseFields2_3 saves it
    ''' together with Default_Distance.
    ''' </summary>
    Private Default_Grade As Double

    Private Grade1_2Field As GradeClass
    Private Grade2_3Field As GradeClass
    ''' <summary>
    ''' While True, the three-block layouts disable the block 2 distance box and hide the options
    ''' button; CloseFields2_3 clears it.
    ''' </summary>
    Private Block_2_Location_fixed As Boolean
    Private SelectedPointGroup As String

    ''' <summary>
    ''' These starting values apply only until SetInitialValues replaces them from the precision
    ''' settings and the buffer.
    ''' </summary>
    Private ElevRounding As Integer = 3
    Private SlopeRounding As Integer = 4
    Private DistanceRounding As Integer = 3

    ''' <summary>
    ''' Loads every field, option and check box from a buffer of named groups; each helper takes the
    ''' first value of a group and interprets it by its type code. Must be called before the form is
    ''' used, because it creates the grade fields that all recalculation and getInitialValues depend
    ''' on.
    ''' </summary>
    Public Sub SetInitialValues(ByVal MyResBuff As ResultBuffer)
        ReturnMethod = "EXIT"

        'need to set up the rounding immediately
        'follows system default rounding
        SlopeRounding = CEUtil.SlopePrecision()
        ' Elevations and distances get at least one more decimal place than slopes; for example,
        ' slope 2 and elevation 2 give ElevRounding 3. Values stored in the buffer then replace
        ' these without that minimum.
        ElevRounding = Math.Max(CEUtil.ElevationPrecision(), SlopeRounding + 1)
        DistanceRounding = Math.Max(CEUtil.DistancePrecision(), SlopeRounding + 1)

        ElevRounding = GetResBuffInteger(MyResBuff, "ElevationRounding", ElevRounding)
        SlopeRounding = GetResBuffInteger(MyResBuff, "SlopeRounding", SlopeRounding)
        DistanceRounding = GetResBuffInteger(MyResBuff, "DistanceRounding", DistanceRounding)

        ' The grade fields keep the precision they are given at construction, so the final slope
        ' precision must already be read here.
        Grade1_2Field = New GradeClass(txtGrade1_2, lblGrade1_2, lblGrade1_2b, SlopeRounding)
        Grade2_3Field = New GradeClass(txtGrade2_3, lblGrade2_3a, lblGrade2_3b, SlopeRounding)

        Block_2_Location_fixed = GetResBuffBoolean(MyResBuff, "GT:Block_2_Location_fixed", False)

        ' The first value of the group is taken as the point group name and put into the combo box
        ' text.
        Dim rbPointGroup As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, "SelectedPointGroup")
        If Not rbPointGroup Is Nothing Then
            SelectedPointGroup = rbPointGroup.AsArray()(0).Value
            cboPointGroup.Text = SelectedPointGroup
        End If


        ' First load of the stored geometry, so the boxes already hold numbers when the radio
        ' buttons below are checked.
        SetControlText(MyResBuff, "GT:Block_1_Elevation", txtElev1, ElevRounding)
        Grade1_2Field.Grade = GetResBuffReal(MyResBuff, "GT:Block_1_2_Grade")
        SetControlText(MyResBuff, "GT:Block_1_2_Delta", txtDelta1_2, ElevRounding)
        SetControlText(MyResBuff, "GT:Block_1_2_Distance", txtDist1_2, DistanceRounding)

        SetControlText(MyResBuff, "GT:Block_2_Elevation", txtElev2, ElevRounding)
        Grade2_3Field.Grade = GetResBuffReal(MyResBuff, "GT:Block_2_3_Grade")
        SetControlText(MyResBuff, "GT:Block_2_3_Delta", txtDelta2_3, ElevRounding)
        SetControlText(MyResBuff, "GT:Block_2_3_Distance", txtDist2_3, DistanceRounding)

        SetControlText(MyResBuff, "GT:Block_3_Elevation", txtElev3, ElevRounding)


        SetControlText(MyResBuff, "GT:LeaderLength", txtLeaderLength, 3)
        SetControlText(MyResBuff, "GT:LeaderArrow", txtLeaderArrow, 3)
        SetControlText(MyResBuff, "GT:TextSize", txtTextSize, 3)

        SetCheckBox(MyResBuff, "GT:LabelGrade", chkLabelGrade)
        SetCheckBox(MyResBuff, "GT:ShowPercent", chkAppendPct)
        SetCheckBox(MyResBuff, "GT:ShowAtSymbol", chkShowAtSymbol)
        SetCheckBox(MyResBuff, "GT:ShowDelta", chkShowDelta)
        SetCheckBox(MyResBuff, "GT:ShowDistance", chkShowDistance)

        Dim ResBuffItem2 As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, "GT:GradeOption")
        If Not ResBuffItem2 Is Nothing Then
            If ResBuffItem2.AsArray()(0).Value <> "" Then

                ' Checking a radio button here runs its CheckedChanged handler at once, so
                ' HoldElevation, Interpolate or CloseFields2_3 may run on the values just loaded.
                ' At that point Original_Distance, Default_Distance and Default_Grade still hold
                ' what they had before this call. A button that is already checked raises no
                ' event, and an unmatched string leaves the current choice.
                Select Case CStr(ResBuffItem2.AsArray()(0).Value)
                    Case Is = "Hold Grade"
                        rbHoldGrade.Checked = True
                    Case Is = "Hold Delta"
                        rbHoldDelta.Checked = True
                    Case Is = "Hold Distance"
                        rbHoldDistance.Checked = True
                    Case Is = "Interpolate"
                        rbInterpolate.Checked = True
                    Case Is = "No Break"
                        rbNoBreak.Checked = True
                    Case Is = "Hold Elevation"
                        rbHoldElevation.Checked = True
                End Select

            End If
        End If

        ResBuffItem2 = ceResultBuffer.GetGroup(MyResBuff, "GT:isPL")

        If Not ResBuffItem2 Is Nothing Then
            ' Setting either distance button raises its CheckedChanged handler, which sets
            ' PICKREFERENCELINE or REMOVEREFERENCELINE and hides the form. The reference-line
            ' button is enabled only for the entity choice.
            If CType(ResBuffItem2.AsArray()(0).Value, Boolean) = True Then
                rbDistanceEntity.Checked = True
                Button6.Enabled = True

            Else
                rbDistanceLinear.Checked = True

            End If
            ' Restoring the stored choice is no user action, so the form still returns EXIT.
            ReturnMethod = "EXIT"
        End If

        ResBuffItem2 = ceResultBuffer.GetGroup(MyResBuff, "UseBlock")
        If Not ResBuffItem2 Is Nothing Then
            ' When the buffer names a block, the leader and text size boxes and their labels are
            ' hidden; any other value shows them, and with no UseBlock group they keep their
            ' designed state.
            If ResBuffItem2.AsArray()(0).Value.ToString.ToUpper = "BLOCK" Then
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


        ' Second pass over the same fields. Whatever the radio handlers wrote into the boxes is
        ' replaced with the stored values, while the visibility and enabled states they set
        ' remain.
        SetControlText(MyResBuff, "GT:Block_1_Elevation", txtElev1, ElevRounding)
        Grade1_2Field.Grade = GetResBuffReal(MyResBuff, "GT:Block_1_2_Grade")
        SetControlText(MyResBuff, "GT:Block_1_2_Delta", txtDelta1_2, ElevRounding)
        SetControlText(MyResBuff, "GT:Block_1_2_Distance", txtDist1_2, DistanceRounding)

        SetControlText(MyResBuff, "GT:Block_2_Elevation", txtElev2, ElevRounding)
        Grade2_3Field.Grade = GetResBuffReal(MyResBuff, "GT:Block_2_3_Grade")
        SetControlText(MyResBuff, "GT:Block_2_3_Delta", txtDelta2_3, ElevRounding)
        SetControlText(MyResBuff, "GT:Block_2_3_Distance", txtDist2_3, DistanceRounding)

        SetControlText(MyResBuff, "GT:Block_3_Elevation", txtElev3, ElevRounding)

        ' Because this pass comes later, leader length, arrow size and text size end up rounded to
        ' DistanceRounding rather than to the three places used in the first pass.
        SetControlText(MyResBuff, "GT:LeaderLength", txtLeaderLength, DistanceRounding)
        SetControlText(MyResBuff, "GT:LeaderArrow", txtLeaderArrow, DistanceRounding)
        SetControlText(MyResBuff, "GT:TextSize", txtTextSize, DistanceRounding)

        SetCheckBox(MyResBuff, "GT:LabelGrade", chkLabelGrade)
        ' Runs once the label-grade box has its stored state, so the dependent options start
        ' enabled or disabled to match it.
        GradeFieldsEnableOrDisable()

        SetCheckBox(MyResBuff, "GT:ShowPercent", chkAppendPct)
        SetCheckBox(MyResBuff, "GT:ShowAtSymbol", chkShowAtSymbol)
        SetCheckBox(MyResBuff, "GT:ShowDelta", chkShowDelta)
        SetCheckBox(MyResBuff, "GT:ShowDistance", chkShowDistance)

        ' The total length is taken from the two segment boxes as loaded, e.g. 12.5 and 7.5 give
        ' 20. SetControlText puts "0" into an empty box, so CDbl finds a number.
        Original_Distance = CDbl(txtDist1_2.Text) + CDbl(txtDist2_3.Text)
        Default_Distance = GetResBuffReal(MyResBuff, "GT:Default_Distance")
        Distance_1_3 = GetResBuffReal(MyResBuff, "GT:Block_1_3_Distance")

        'Backup value
        If Default_Distance <= 0 Then
            ' GetResBuffReal returns 0 for a missing group, so a missing or non-positive default
            ' distance becomes 10.
            Default_Distance = 10
        End If

        ' A missing default grade reads as 0.
        Default_Grade = GetResBuffReal(MyResBuff, "GT:Default_Grade")

    End Sub

    ''' <summary>
    ''' Reads the first value of the named group as a Double. Codes 5003 and 5001 return the value
    ''' when it is numeric, and code 5005 returns non-empty text converted to a number. A missing
    ''' group, any other code, empty text or a non-numeric value all give 0, so a stored 0 cannot be
    ''' told apart from a missing one.
    ''' </summary>
    Public Function GetResBuffReal(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String) As Double
        Dim ResBuffItem As ResultBuffer

        ResBuffItem = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If Not ResBuffItem Is Nothing Then


            If ResBuffItem.AsArray()(0).TypeCode = 5003 Or ResBuffItem.AsArray()(0).TypeCode = 5001 Then      'Integer, Short

                If Not IsNumeric(ResBuffItem.AsArray()(0).Value) Then
                    Return 0
                Else
                    Return ResBuffItem.AsArray()(0).Value
                End If


            ElseIf ResBuffItem.AsArray()(0).TypeCode = 5005 Then
                If ResBuffItem.AsArray()(0).Value <> "" Then
                    Return ResBuffItem.AsArray()(0).Value
                End If
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Works like GetResBuffReal, with two differences: only code 5003 is treated as numeric, and
    ''' every unusable case returns DefaultValue. This lets the rounding settings keep their
    ''' computed values when the buffer has none. A value stored under code 5001 also yields the
    ''' default.
    ''' </summary>
    Public Function GetResBuffInteger(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal DefaultValue As Integer) As Integer
        Dim ResBuffItem As ResultBuffer

        ResBuffItem = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If Not ResBuffItem Is Nothing Then
            If ResBuffItem.AsArray()(0).TypeCode = 5003 Then

                If Not IsNumeric(ResBuffItem.AsArray()(0).Value) Then
                    Return DefaultValue
                Else
                    Return ResBuffItem.AsArray()(0).Value
                End If


            ElseIf ResBuffItem.AsArray()(0).TypeCode = 5005 Then
                If ResBuffItem.AsArray()(0).Value <> "" Then
                    Return ResBuffItem.AsArray()(0).Value
                End If
            End If
        End If
        Return DefaultValue
    End Function

    ''' <summary>
    ''' The result depends only on the type code: 5021 gives True, 5019 gives False, and any other
    ''' code or a missing group gives DefaultValue. The stored value itself is never read.
    ''' </summary>
    Public Function GetResBuffBoolean(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal DefaultValue As Boolean) As Boolean
        Dim ResBuffItem As ResultBuffer

        ResBuffItem = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If Not ResBuffItem Is Nothing Then
            If ResBuffItem.AsArray()(0).TypeCode = 5021 Then
                Return True
            ElseIf ResBuffItem.AsArray()(0).TypeCode = 5019 Then
                Return False
            End If
        End If
        Return DefaultValue
    End Function

    ''' <summary>
    ''' Numbers under codes 5003 or 5001 are rounded to RoundPrecision before display, e.g. 12.34567
    ''' at 3 places becomes "12.346". Text under 5005 is copied without rounding. In every other
    ''' case the box keeps its old text.
    ''' </summary>
    Public Sub SetControlText(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As TextBox, ByVal RoundPrecision As Integer)
        Dim ResBuffItem As ResultBuffer

        ResBuffItem = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If Not ResBuffItem Is Nothing Then
            If ResBuffItem.AsArray()(0).TypeCode = 5003 Or ResBuffItem.AsArray()(0).TypeCode = 5001 Then 'integer, short
                Mycontrol.Text = Math.Round(ResBuffItem.AsArray()(0).Value, RoundPrecision).ToString

            ElseIf ResBuffItem.AsArray()(0).TypeCode = 5005 Then
                If ResBuffItem.AsArray()(0).Value <> "" Then
                    Mycontrol.Text = ResBuffItem.AsArray()(0).Value
                End If
            End If

        End If
        ' An empty box gets "0", so the later conversions in this form always find a number.
        If Mycontrol.Text = "" Then
            Mycontrol.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' Only code 5021 changes the box, setting Checked from the stored value. Any other code,
    ''' including the one GetResBuffBoolean treats as False, leaves the check state as it was.
    ''' </summary>
    Public Sub SetCheckBox(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As CheckBox)
        Dim ResBuffItem As ResultBuffer

        ResBuffItem = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If Not ResBuffItem Is Nothing Then
            If ResBuffItem.AsArray()(0).TypeCode = 5021 Then Mycontrol.Checked = ResBuffItem.AsArray()(0).Value

        End If


    End Sub

    ''' <summary>
    ''' Builds the buffer the caller reads after the form hides, using the same keys
    ''' SetInitialValues reads, so passing it back restores the form. Grades come from the grade
    ''' fields, so an unedited grade is written at full precision rather than as displayed.
    ''' </summary>
    Public Function getInitialValues() As ResultBuffer
        Dim MyResBuff As New ResultBuffer

        GetControlText(MyResBuff, "GT:Block_1_Elevation", txtElev1)
        ceResultBuffer.AddDecimalToResult(MyResBuff, "GT:Block_1_2_Grade", CType(Grade1_2Field.Grade, Decimal))
        GetControlText(MyResBuff, "GT:Block_1_2_Delta", txtDelta1_2)
        GetControlText(MyResBuff, "GT:Block_1_2_Distance", txtDist1_2)

        GetControlText(MyResBuff, "GT:Block_2_Elevation", txtElev2)
        ceResultBuffer.AddDecimalToResult(MyResBuff, "GT:Block_2_3_Grade", CType(Grade2_3Field.Grade, Decimal))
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

        'record which options button is pressed

        Dim strTemp As String
        If rbHoldGrade.Checked = True Then strTemp = "Hold Grade"
        If rbHoldDelta.Checked = True Then strTemp = "Hold Delta"
        If rbHoldDistance.Checked = True Then strTemp = "Hold Distance"
        If rbInterpolate.Checked = True Then strTemp = "Interpolate"
        If rbNoBreak.Checked = True Then strTemp = "No Break"
        If rbHoldElevation.Checked = True Then strTemp = "Hold Elevation"

        ' The strings written here are the ones SetInitialValues matches, so the chosen option
        ' survives the round trip.
        ceResultBuffer.AddStringToResult(MyResBuff, "GT:GradeOption", strTemp)

        If rbDistanceEntity.Checked Then
            ceResultBuffer.AddBooleanToResult(MyResBuff, "GT:isPL", True)
        Else
            ceResultBuffer.AddBooleanToResult(MyResBuff, "GT:isPL", False)
        End If

        ' Tells the caller which button or choice hid the form; EXIT unless the user acted.
        ceResultBuffer.AddStringToResult(MyResBuff, "ReturnCode", ReturnMethod)

        ceResultBuffer.AddBooleanToResult(MyResBuff, "GT:Block_2_Location_fixed", Block_2_Location_fixed)

        ' The combo box's current text is what gets stored as the selected group.
        SelectedPointGroup = cboPointGroup.Text
        ceResultBuffer.AddStringToResult(MyResBuff, "SelectedPointGroup", SelectedPointGroup)


        Return MyResBuff
    End Function

    ''' <summary>
    ''' Converts the box text to Double and stores it as a decimal under FieldName; non-numeric text
    ''' makes the conversion throw.
    ''' </summary>
    Public Sub GetControlText(ByRef MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As TextBox)

        ceResultBuffer.AddDecimalToResult(MyResBuff, FieldName, CType(Mycontrol.Text, Double))

    End Sub

    Public Sub GetCheckBox(ByRef MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As CheckBox)

        ' Stores the check state as a boolean, which SetCheckBox reads back.
        ceResultBuffer.AddBooleanToResult(MyResBuff, FieldName, Mycontrol.Checked)

    End Sub

#Region "Button Handling"
    '*************************************
    'This section handles buttons
    '*************************************
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click

        ' Each button stores its code and then hides the form instead of closing it, so the
        ' controls and their values stay available to getInitialValues.
        ReturnMethod = "UPDATEBLOCKS"

        Me.Hide()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        ReturnMethod = "EXIT"
        Me.Hide()
    End Sub

    Private Sub cmdPick1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPick1.Click

        ReturnMethod = "PICK1"
        Me.Hide()
    End Sub

    Private Sub cmdPick2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPick2.Click

        ReturnMethod = "PICK2"
        Me.Hide()
    End Sub
    Private Sub cmdPick3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPick3.Click

        ReturnMethod = "PICK3"
        Me.Hide()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' This button is enabled by SetInitialValues only when the stored isPL value is true.
        ReturnMethod = "PICKREFERENCELINE"

        Me.Hide()
    End Sub

    Private Sub rbDistanceEntity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDistanceEntity.CheckedChanged
        ' CheckedChanged also fires on the button being unchecked, so only the newly checked one
        ' acts. Measuring along an entity asks the caller to pick a reference line.
        If rbDistanceEntity.Checked = True Then
            ReturnMethod = "PICKREFERENCELINE"
            Me.Hide()
        End If

    End Sub

    Private Sub rbDistanceLinear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDistanceLinear.CheckedChanged
        ' Switching back to straight-line distance asks the caller to drop the reference line.
        If rbDistanceLinear.Checked = True Then
            ReturnMethod = "REMOVEREFERENCELINE"
            Me.Hide()
        End If
    End Sub

    Private Sub cmdGrades_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrades.Click
        'check for bad checkbox combinations
        If rbHoldGrade.Checked = True Or rbNoBreak.Checked = True Or rbHoldDelta.Checked = True Then rbHoldDistance.Checked = True

        ReturnMethod = "GRADES"
        Me.Hide()

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim db As Database = ceDatabase.GetCurDwg

        Try
            ' The help file is located through the host's file search; any failure to find or open
            ' it is ignored, so the form stays usable.
            Dim ceChmLocation As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
            System.Windows.Forms.Help.ShowHelp(Me.cmdHelp, ceChmLocation, "grade-tool.htm")
        Catch ex As Exception
        End Try

    End Sub

    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click

        ' Returns RESET and leaves it to the caller to act on it.
        ReturnMethod = "RESET"
        Me.Hide()
    End Sub

#End Region

#Region "Radio Button Code"
    '*************************************
    'This section handles radio buttons
    '*************************************
    Private Sub rbHoldDelta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldDelta.CheckedChanged
        ' Hold delta, hold grade and no break use two blocks. The layout is collapsed only while
        ' block 3's elevation is still shown, so checking one of these again does not collapse it
        ' twice.
        If rbHoldDelta.Checked = True Then
            If Me.txtElev3.Visible = True Then
                'Then, this is a change item
                CloseFields2_3()
            End If
        End If

    End Sub
    Private Sub rbHoldGrade_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldGrade.CheckedChanged
        If rbHoldGrade.Checked = True Then
            If Me.txtElev3.Visible = True Then
                'Then, this is a change item
                CloseFields2_3()
            End If
        End If

    End Sub

    Private Sub rbHoldDistance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldDistance.CheckedChanged
        ' Hold distance and hold elevation share HoldElevation, which brings back the three-block
        ' layout.
        If rbHoldDistance.Checked = True Then
            HoldElevation()
        End If
    End Sub

    Private Sub rbNoBreak_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNoBreak.CheckedChanged
        If rbNoBreak.Checked = True Then
            If Me.txtElev3.Visible = True Then
                'Then, this is a change item
                CloseFields2_3()
            End If
        End If
    End Sub
    Private Sub rbHoldElevation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldElevation.CheckedChanged
        If rbHoldElevation.Checked = True Then
            HoldElevation()
        End If

    End Sub

    Private Sub rbInterpolate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInterpolate.CheckedChanged
        If rbInterpolate.Checked = True Then
            ' Interpolate puts all three blocks on one straight grade.
            Interpolate()
        End If
    End Sub

#End Region

#Region "Change Grade and Length Procedures"
    '*************************************
    'This section changes the grades and lengths
    '*************************************
    Private Sub Interpolate()

        ' Rebuilds three blocks on a single grade from block 1 to block 3. Block 2 moves to
        ' Default_Distance if it sat at the end of the run, and both segments take the grade
        ' (Elev3 - Elev1) / Original_Distance * 100. Example: Elev1 100, Elev3 102,
        ' Original_Distance 20 and Dist1 10 give grade 10, Delta1 1, Elev2 101, Delta2 1 and Elev3
        ' 102.
        Dim Elev1 As Double
        Dim Dist1 As Double
        Dim Delta1 As Double
        Dim Elev2 As Double
        Dim Grade1 As Double

        Dim Dist2 As Double
        Dim Delta2 As Double
        Dim Elev3 As Double
        Dim Grade2 As Double

        'Get all variables from form
        Elev1 = txtElev1.Text
        Dist1 = txtDist1_2.Text
        Delta1 = txtDelta1_2.Text
        Elev2 = txtElev2.Text
        Grade1 = Grade1_2Field.Grade

        Dist2 = txtDist2_3.Text
        Delta2 = txtDelta2_3.Text
        Elev3 = txtElev3.Text
        Grade2 = Grade2_3Field.Grade

        'reset everything to normal, cause we know that the end elevation isn't needed anymore
        txtDist2_3.Visible = True
        lblDist2_3.Visible = True
        txtDelta2_3.Visible = True
        lblDelta2_3.Visible = True
        Grade2_3Field.Visible = True
        txtElev3.Visible = True
        lblElev3.Visible = True
        cmdPick3.Visible = True

        ' The box gets block 2's elevation, but Elev3 keeps the value read earlier. That value is
        ' 0 after CloseFields2_3, and the test further down then uses Elev2 for it.
        txtElev3.Text = txtElev2.Text 'don't change the grade here


        ' Segment 2 distance and grade are derived in this mode, so their boxes are disabled.
        txtDist2_3.Enabled = False
        If Block_2_Location_fixed Then
            txtDist1_2.Enabled = False
            cmdOptions.Visible = False
        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True
        End If
        txtGrade2_3.Enabled = False

        'SET the distance field to its default
        If Dist1 = Original_Distance Then
            ' Block 2 at the full length means the layout was collapsed, so block 2 goes back to
            ' the default distance.
            Dist1 = Default_Distance
        End If

        txtDist1_2.Text = Math.Round(Dist1, DistanceRounding).ToString
        Dist2 = Original_Distance - Dist1
        txtDist2_3.Text = Math.Round(Dist2, DistanceRounding).ToString

        'hold grade at end
        If Elev3 = 0 Then Elev3 = Elev2
        Dim Delta3 As Double = Elev3 - Elev1
        ' The grade is rounded before use, so the Elev3 recomputed below can differ from the one
        ' read. For example, Elev1 100, Elev3 100.001, Original_Distance 30 and two slope places
        ' give grade 0 and a new Elev3 of 100.
        Dim Grade3 As Double = Math.Round(Delta3 / Original_Distance * 100, SlopeRounding)
        Grade1 = Grade3
        Grade2 = Grade3

        'Set grades into field
        Grade1_2Field.Grade = Grade1
        Grade2_3Field.Grade = Grade2

        'Set deltas into field
        Delta1 = Dist1 * (Grade1 / 100)
        ' Both segments are rebuilt forward from Elev1 with the shared grade, so Elev2 and Elev3
        ' follow from it.
        txtDelta1_2.Text = Math.Round(Delta1, ElevRounding).ToString

        'Set Elevations into field
        Elev2 = Elev1 + Delta1
        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString


        'Set deltas into field
        Delta2 = Dist2 * (Grade2 / 100)
        txtDelta2_3.Text = Math.Round(Delta2, ElevRounding).ToString

        'Set Elevations into field
        Elev3 = Elev2 + Delta2
        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString

    End Sub


    ''' <summary>
    ''' Restores the three-block layout, with every block 2-3 field visible and grade 2-3 editable.
    ''' When Elev3 is 0, the marker CloseFields2_3 leaves, the end elevation moves back out to block
    ''' 3. Block 2 is then recreated at Default_Distance and Default_Grade, and the second grade
    ''' takes up the rest of the rise. Otherwise only visibility and enabled states change.
    ''' </summary>
    Private Sub HoldElevation()
        'Changes the Deltas and Grades when Elevations are being held - this process only
        Dim Elev1 As Double
        Dim Dist1 As Double
        Dim Delta1 As Double
        Dim Elev2 As Double
        Dim Grade1 As Double

        Dim Dist2 As Double
        Dim Delta2 As Double
        Dim Elev3 As Double
        Dim Grade2 As Double

        'Get all variables from form
        Elev1 = txtElev1.Text
        Elev2 = txtElev2.Text
        Elev3 = txtElev3.Text

        Dist1 = txtDist1_2.Text
        Delta1 = txtDelta1_2.Text

        Dist2 = txtDist2_3.Text
        Delta2 = txtDelta2_3.Text

        'set grades in case they aren't
        Grade1 = Grade1_2Field.Grade

        Grade2 = Grade2_3Field.Grade


        'reset everything to normal, cause we know that the end elevation isn't needed anymore
        txtDist2_3.Visible = True
        lblDist2_3.Visible = True
        txtDelta2_3.Visible = True
        lblDelta2_3.Visible = True
        Grade1_2Field.Visible = True

        Grade2_3Field.Visible = True
        txtElev3.Visible = True
        lblElev3.Visible = True
        cmdPick3.Visible = True
        If Block_2_Location_fixed Then
            txtDist1_2.Enabled = False
            cmdOptions.Visible = False
        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True
        End If
        txtDist2_3.Enabled = False
        ' Grade 2-3 can be typed in this mode, unlike in Interpolate.
        txtGrade2_3.Enabled = True

        ' Example: Elev1 100, end elevation 103, Original_Distance 30, Default_Distance 10 and
        ' Default_Grade 2 give Delta1 0.2, Elev2 100.2, Dist2 20, Delta2 2.8 and a second grade of
        ' 14.
        If Elev3 = 0 Then
            Elev3 = Elev2
            txtElev3.Text = txtElev2.Text
            Dist1 = Default_Distance 'hand in mid-distance
            txtDist1_2.Text = Math.Round(Dist1, DistanceRounding)

            Grade1 = Default_Grade 'grade should be set back to what should have been
            Grade1_2Field.Grade = Grade1

            Delta1 = Dist1 * (Grade1 / 100)
            txtDelta1_2.Text = Math.Round(Delta1, ElevRounding).ToString

            Elev2 = Elev1 + Delta1
            txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString

            Dist2 = Original_Distance - Dist1
            txtDist2_3.Text = Math.Round(Dist2, DistanceRounding).ToString

            Delta2 = Elev3 - Elev2
            txtDelta2_3.Text = Math.Round(Delta2, ElevRounding).ToString

            ' If Default_Distance equals the total length, Dist2 is 0 and this division gives an
            ' infinite or NaN grade, since Double division does not throw.
            Grade2 = Delta2 / Dist2 * 100
            Grade2_3Field.Grade = Grade2

        End If

    End Sub

    ''' <summary>
    ''' Collapses to two blocks: block 2 takes block 3's elevation and the whole length, and block
    ''' 3's fields are zeroed and hidden. The current block 2 distance and grade are saved first, so
    ''' HoldElevation can recreate block 2 where it was.
    ''' </summary>
    Private Sub CloseFields2_3()
        'Closes the interior block
        'Interior fields go to zero

        'need to set the default back to before the interior block was set
        Default_Distance = CType(txtDist1_2.Text, Double)
        Default_Grade = Grade1_2Field.Grade

        Dim Elev1 As Double
        Dim Dist1 As Double
        Dim Delta1 As Double
        Dim Elev2 As Double
        Dim Grade1 As Double

        Dim Dist2 As Double
        Dim Delta2 As Double
        Dim Elev3 As Double
        Dim Grade2 As Double

        'Get all variables from form
        Elev1 = txtElev1.Text
        Dist1 = txtDist1_2.Text
        Delta1 = txtDelta1_2.Text
        Elev2 = txtElev2.Text
        Dist2 = txtDist2_3.Text
        Delta2 = txtDelta2_3.Text
        Elev3 = txtElev3.Text

        'set grades in case they aren't
        Grade1 = Grade1_2Field.Grade

        Grade2 = Grade2_3Field.Grade

        If Block_2_Location_fixed Then
            Block_2_Location_fixed = False
            ' A fixed block 2 location is released, and the total length is taken from
            ' Distance_1_3 as read from the buffer.
            Original_Distance = Distance_1_3 'took out that fixed location
        End If

        Elev2 = Elev3
        txtElev2.Text = txtElev3.Text

        Dist1 = Original_Distance
        Delta1 = Elev2 - Elev1
        ' Example: Elev1 100, Elev3 103 and Original_Distance 30 give Delta1 3 and grade 10 for
        ' the single segment.
        Grade1 = Delta1 / Dist1 * 100

        Dist2 = 0
        Delta2 = 0
        Grade2 = 0
        Elev3 = 0


        txtDist1_2.Text = Math.Round(Dist1, DistanceRounding).ToString
        txtDelta1_2.Text = Math.Round(Delta1, ElevRounding).ToString
        Grade1_2Field.Grade = Grade1

        txtDist2_3.Text = "0"
        txtDelta2_3.Text = "0"
        Grade2_3Field.Grade = 0
        ' An elevation of 0 in block 3 is the marker that HoldElevation and Interpolate test to
        ' know the layout is collapsed.
        txtElev3.Text = "0"

        'now hide them
        txtDist2_3.Visible = False
        lblDist2_3.Visible = False
        txtDelta2_3.Visible = False
        lblDelta2_3.Visible = False
        Grade2_3Field.Visible = False
        txtElev3.Visible = False
        lblElev3.Visible = False
        cmdPick3.Visible = False

        ' Block 2 now sits at the full length, so its distance is locked.
        txtDist1_2.Enabled = False
        cmdOptions.Visible = False
    End Sub

    'Procedures which check if items updated
    Private Sub txtElev1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev1.TextChanged
        ' Marks the form dirty for user typing and code writes alike; RecalcFields clears the flag
        ' again after its own writes.
        IsDirty = True
    End Sub
    Private Sub txtDist1_2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist1_2.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtDelta1_2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelta1_2.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtGrade1_2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGrade1_2.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtElev2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev2.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtDist2_3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist2_3.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtDelta2_3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelta2_3.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtGrade2_3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGrade2_3.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtElev3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev3.TextChanged
        IsDirty = True
    End Sub



    'process the handler which actually calculates
    Private Sub txtElev1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev1.KeyDown
        ' Enter runs the same recalculation as leaving the box. SuppressKeyPress keeps the key
        ' from reaching the text box, and WhichField must be set before RecalcFields reads it.
        If e.KeyCode = Windows.Forms.Keys.Enter Then 'enter
            e.SuppressKeyPress = True
            WhichField = "txtElev1"
            RecalcFields()
        End If

    End Sub

    Private Sub txtElev1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev1.LostFocus
        ' Leaving the box after Enter recalculates only if the text changed again, because
        ' RecalcFields clears IsDirty.
        WhichField = "txtElev1"
        RecalcFields()
    End Sub

    Private Sub txtElev2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev2.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then 'enter
            e.SuppressKeyPress = True
            WhichField = "txtElev2"
            RecalcFields()
        End If


    End Sub

    Private Sub txtElev2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev2.LostFocus
        WhichField = "txtElev2"
        RecalcFields()
    End Sub

    Private Sub txtElev3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev3.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then 'enter
            e.SuppressKeyPress = True
            WhichField = "txtElev3"
            RecalcFields()
        End If


    End Sub

    Private Sub txtElev3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev3.LostFocus
        WhichField = "txtElev3"
        RecalcFields()
    End Sub


    Private Sub txtDist1_2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDist1_2.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then 'enter
            e.SuppressKeyPress = True
            WhichField = "txtDist1_2"
            RecalcFields()
        End If

    End Sub
    Private Sub txtDist1_2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist1_2.LostFocus
        WhichField = "txtDist1_2"
        RecalcFields()

    End Sub

    Private Sub txtDist2_3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDist2_3.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then 'enter
            e.SuppressKeyPress = True
            WhichField = "txtDist2_3"
            RecalcFields()
        End If

    End Sub
    Private Sub txtDist2_3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist2_3.LostFocus
        WhichField = "txtDist2_3"
        RecalcFields()

    End Sub



    Private Sub txtDelta1_2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDelta1_2.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then 'enter
            e.SuppressKeyPress = True
            WhichField = "txtDelta1_2"
            RecalcFields()
        End If


    End Sub
    Private Sub txtDelta1_2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelta1_2.LostFocus
        WhichField = "txtDelta1_2"
        RecalcFields()
    End Sub

    Private Sub txtDelta2_3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDelta2_3.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then 'enter
            e.SuppressKeyPress = True
            WhichField = "txtDelta2_3"
            RecalcFields()
        End If


    End Sub

    Private Sub txtDelta2_3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelta2_3.LostFocus
        WhichField = "txtDelta2_3"
        RecalcFields()
    End Sub


    Private Sub txtGrade1_2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGrade1_2.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then 'enter
            e.SuppressKeyPress = True
            WhichField = "txtGrade1_2"
            RecalcFields()
        End If

    End Sub
    Private Sub txtGrade1_2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGrade1_2.LostFocus
        WhichField = "txtGrade1_2"
        RecalcFields()


    End Sub



    Private Sub txtGrade2_3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGrade2_3.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then 'enter
            e.SuppressKeyPress = True
            WhichField = "txtGrade2_3"
            RecalcFields()
        End If
    End Sub
    Private Sub txtGrade2_3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGrade2_3.LostFocus
        WhichField = "txtGrade2_3"
        RecalcFields()


    End Sub


    ''' <summary>
    ''' Recomputes the dependent boxes after an edit in the box named by WhichField, following the
    ''' mode chosen with the radio buttons. It reads every box as a number, runs that box's case in
    ''' the matching mode, and writes rounded results back. Grades go through the grade fields so
    ''' they keep full precision.
    ''' </summary>
    Private Sub RecalcFields()
        If IsDirty = True Then
            ' Nothing is recalculated while any box holds text that is not a number.
            If Not (IsNumeric(txtElev1.Text) AndAlso IsNumeric(txtElev2.Text) AndAlso IsNumeric(txtElev3.Text) _
                AndAlso IsNumeric(txtDist1_2.Text) AndAlso IsNumeric(txtDelta1_2.Text) _
                AndAlso IsNumeric(txtDist2_3.Text) AndAlso IsNumeric(txtDelta2_3.Text) _
                AndAlso IsNumeric(txtGrade1_2.Text) AndAlso IsNumeric(txtGrade2_3.Text)) Then Exit Sub
            ' Cleared before the writes below; those writes raise TextChanged and set it again.
            IsDirty = False
            Dim Elev1 As Double
            Dim Dist1 As Double
            Dim Delta1 As Double
            Dim Elev2 As Double
            Dim Grade1 As Double

            Dim Dist2 As Double
            Dim Delta2 As Double
            Dim Elev3 As Double
            Dim Grade2 As Double

            'Get all variables from form
            Elev1 = txtElev1.Text
            Elev2 = txtElev2.Text
            Elev3 = txtElev3.Text

            Dist1 = txtDist1_2.Text
            Delta1 = txtDelta1_2.Text

            Dist2 = txtDist2_3.Text
            Delta2 = txtDelta2_3.Text

            'set grades in case they aren't
            Grade1 = Grade1_2Field.Grade

            Grade2 = Grade2_3Field.Grade

            ' Two-block modes: edits change only the block 1 to block 2 values. Example: changing
            ' Elev1 from 100 to 101 with Delta1 2 moves Elev2 to 103.
            If rbHoldGrade.Checked = True Or rbNoBreak.Checked = True Or rbHoldDelta.Checked = True Then


                'holding the grade means that we need to change the elevation based on the distance change
                Select Case WhichField
                    Case Is = "txtElev1"
                        Elev2 = Elev1 + Delta1
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString

                    Case Is = "txtDist1_2"
                        MsgBox("Changed Dist 1 to 2 on no break, hold grade, hold delta ")

                    Case Is = "txtDelta1_2"

                        Elev2 = Elev1 + Delta1
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString

                        Grade1 = Delta1 / Dist1 * 100
                        Grade1_2Field.Grade = Grade1
                    Case Is = "txtGrade1_2"

                        Grade1 = txtGrade1_2.Text
                        Grade1_2Field.Grade = Grade1
                        ' The typed grade drives the delta: grade 2 over distance 30 gives Delta1
                        ' 0.6 and raises Elev2 by that amount.
                        Delta1 = Grade1 / 100 * Dist1
                        txtDelta1_2.Text = Math.Round(Delta1, ElevRounding).ToString

                        Elev2 = Elev1 + Delta1
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString


                    Case Is = "txtElev2"

                        Delta1 = Elev2 - Elev1
                        txtDelta1_2.Text = Math.Round(Delta1, ElevRounding).ToString

                        ' A block 1-2 distance of 0 makes this grade infinite or NaN rather than
                        ' raising an error.
                        Grade1 = Delta1 / Dist1 * 100
                        Grade1_2Field.Grade = Grade1

                End Select
            End If


            ' Hold modes keep block 3's elevation. A segment 1 edit recomputes Elev2, and the
            ' helper then gives segment 2 the grade that still reaches Elev3.
            If rbHoldDistance.Checked = True Or rbHoldElevation.Checked = True Then


                Select Case WhichField
                    Case Is = "txtElev1"
                        Elev2 = Elev1 + Delta1

                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2, Elev3)

                    Case Is = "txtDist1_2"
                        Delta1 = Dist1 * (Grade1 / 100)
                        txtDelta1_2.Text = Math.Round(Delta1, ElevRounding).ToString

                        Elev2 = Elev1 + Delta1
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString

                        ' Segment 2 gets the rest of the total, e.g. Original_Distance 30 and
                        ' Dist1 12 give Dist2 18.
                        Dist2 = Original_Distance - Dist1
                        txtDist2_3.Text = Math.Round(Dist2, DistanceRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2, Elev3)


                    Case Is = "txtDelta1_2"

                        Elev2 = Elev1 + Delta1
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString

                        Grade1 = Delta1 / Dist1 * 100
                        Grade1_2Field.Grade = Grade1

                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2, Elev3)

                    Case Is = "txtGrade1_2"

                        Grade1 = txtGrade1_2.Text
                        Grade1_2Field.Grade = Grade1
                        Delta1 = Grade1 / 100 * Dist1
                        txtDelta1_2.Text = Math.Round(Delta1, ElevRounding).ToString

                        Elev2 = Elev1 + Delta1
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2, Elev3)

                    Case Is = "txtElev2"

                        Delta1 = Elev2 - Elev1
                        txtDelta1_2.Text = Math.Round(Delta1, ElevRounding).ToString

                        Grade1 = Delta1 / Dist1 * 100
                        Grade1_2Field.Grade = Grade1
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2, Elev3)
                    Case Is = "txtDist2_3"
                        MsgBox("Distance 2 3 changed")

                    Case Is = "txtDelta2_3"

                        ' A delta 2-3 edit keeps Elev2 and moves Elev3 by the new delta.
                        Grade2 = Delta2 / Dist2 * 100
                        Elev3 = Elev2 + Delta2

                        Grade2_3Field.Grade = Grade2

                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString

                    Case Is = "txtGrade2_3"

                        Grade2 = txtGrade2_3.Text
                        Grade2_3Field.Grade = Grade2
                        Delta2 = Dist2 * (Grade2 / 100)
                        txtDelta2_3.Text = Math.Round(Delta2, ElevRounding).ToString

                        Elev3 = Elev2 + Delta2
                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString


                    Case Is = "txtElev3"
                        ' An Elev3 edit keeps Elev2 and rederives segment 2's delta and grade.
                        Delta2 = Elev3 - Elev2
                        Grade2 = Delta2 / Dist2 * 100
                        Grade2_3Field.Grade = Grade2

                        txtDelta2_3.Text = Math.Round(Delta2, ElevRounding).ToString

                End Select
            End If

            If rbInterpolate.Checked = True Then
                Dim GradeTemp As Double
                GradeTemp = Elev3 - Elev1
                ' The single grade between the current end elevations, rounded to slope places.
                ' Example: Elev1 100, Elev3 103 and Original_Distance 30 give 10.
                GradeTemp = Math.Round(GradeTemp / Original_Distance * 100, SlopeRounding)

                Select Case WhichField
                    Case Is = "txtElev1"

                        ' An Elev1 edit resets both grades to the single grade and rebuilds
                        ' forward from Elev1, so Elev2 and Elev3 are rewritten.
                        Grade1 = GradeTemp
                        Grade2 = GradeTemp

                        Grade1_2Field.Grade = Grade1
                        Grade2_3Field.Grade = Grade2

                        Delta1 = Grade1 / 100 * Dist1
                        txtDelta1_2.Text = Math.Round(Delta1, ElevRounding).ToString

                        Elev2 = Elev1 + Delta1
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString

                        Delta2 = Dist2 * (Grade2 / 100)
                        txtDelta2_3.Text = Math.Round(Delta2, ElevRounding).ToString

                        Elev3 = Elev2 + Delta2
                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString


                    Case Is = "txtDist1_2"

                        ' A distance edit keeps grade 1-2; the helper then regrades segment 2 to
                        ' reach the unchanged Elev3.
                        Delta1 = Dist1 * (Grade1 / 100)
                        txtDelta1_2.Text = Math.Round(Delta1, ElevRounding).ToString

                        Elev2 = Elev1 + Delta1
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString


                        Dist2 = Original_Distance - Dist1
                        txtDist2_3.Text = Math.Round(Dist2, DistanceRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2, Elev3)


                    Case Is = "txtDelta1_2"

                        Elev2 = Elev1 + Delta1
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString

                        ' A delta edit moves the break point along the unchanged grade: Grade1 2
                        ' and Delta1 0.5 give Dist1 25. A grade of 0 gives an infinite distance.
                        Dist1 = Delta1 / (Grade1 / 100)
                        txtDist1_2.Text = Math.Round(Dist1, DistanceRounding).ToString

                        Dist2 = Original_Distance - Dist1
                        txtDist2_3.Text = Math.Round(Dist2, DistanceRounding).ToString


                        Delta2 = Elev3 - Elev2
                        txtDelta2_3.Text = Math.Round(Delta2, ElevRounding).ToString

                        Grade2 = Delta2 / Dist2 * 100
                        Grade2_3Field.Grade = Grade2


                    Case Is = "txtGrade1_2"

                        Grade1 = txtGrade1_2.Text
                        Grade1_2Field.Grade = Grade1
                        Delta1 = Grade1 / 100 * Dist1
                        txtDelta1_2.Text = Math.Round(Delta1, ElevRounding).ToString

                        Elev2 = Elev1 + Delta1
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString

                        Grade2 = Grade1
                        Grade2_3Field.Grade = Grade2
                        Delta2 = Grade2 / 100 * Dist2
                        txtDelta2_3.Text = Math.Round(Delta2, ElevRounding).ToString

                        Elev3 = Elev2 + Delta2
                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString

                    Case Is = "txtElev2"

                        Delta1 = Elev2 - Elev1
                        txtDelta1_2.Text = Math.Round(Delta1, ElevRounding).ToString

                        ' An Elev2 edit also moves the break point along grade 1-2; segment 2's
                        ' delta is refreshed from the held Elev3.
                        Dist1 = Delta1 / (Grade1 / 100)
                        txtDist1_2.Text = Math.Round(Dist1, DistanceRounding).ToString

                        Dist2 = Original_Distance - Dist1
                        txtDist2_3.Text = Math.Round(Dist2, DistanceRounding).ToString
                        Delta2 = Elev3 - Elev2
                        txtDelta2_3.Text = Math.Round(Delta2, ElevRounding).ToString

                    Case Is = "txtDist2_3"

                        MsgBox("Distance 2 3 changed")

                    Case Is = "txtDelta2_3"

                        ' A delta 2-3 edit keeps Elev3 and both grades and works backwards,
                        ' recomputing both distances and rewriting Elev1.
                        Elev2 = Elev3 - Delta2

                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString

                        Dist2 = Delta2 / (Grade2 / 100)
                        txtDist2_3.Text = Math.Round(Dist2, DistanceRounding).ToString

                        Dist1 = Original_Distance - Dist2
                        txtDist1_2.Text = Math.Round(Dist1, DistanceRounding).ToString


                        'keep same grades 
                        Delta1 = Grade1 / 100 * Dist1
                        txtDelta1_2.Text = Math.Round(Delta1, ElevRounding).ToString

                        Elev1 = Elev2 - Delta1
                        txtElev1.Text = Math.Round(Elev1, ElevRounding).ToString

                    Case Is = "txtGrade2_3"

                        MsgBox("Grade 2 3 changed")

                    Case Is = "txtElev3"
                        'reset the grades
                        Grade1 = GradeTemp
                        Grade2 = GradeTemp

                        Grade1_2Field.Grade = Grade1
                        Grade2_3Field.Grade = Grade2

                        Delta2 = Grade2 / 100 * Dist2
                        txtDelta2_3.Text = Math.Round(Delta2, ElevRounding).ToString

                        Elev2 = Elev3 - Delta2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString

                        Delta1 = Dist1 * (Grade1 / 100)
                        txtDelta1_2.Text = Math.Round(Delta1, ElevRounding).ToString

                        Elev1 = Elev2 - Delta1
                        txtElev1.Text = Math.Round(Elev1, ElevRounding).ToString



                End Select
            End If

            ' Cleared again after the writes above, so the next LostFocus does not recalculate the
            ' same values.
            IsDirty = False

        End If

    End Sub
    ''' <summary>
    ''' Writes the block 2-3 delta and block 3 elevation from a grade and distance, e.g. grade 5
    ''' over 20 gives delta 1. Elev3 is passed by value, so the new elevation reaches only the text
    ''' box.
    ''' </summary>
    Private Sub Recalc_Elev3_using_Elev2_and_Grade_2_3(ByVal Elev2 As Double, ByVal Grade2_3 As Double, ByVal Dist2_3 As Double, ByVal Elev3 As Double)
        Dim Delta2 As Double
        Delta2 = Dist2_3 * (Grade2_3 / 100)
        txtDelta2_3.Text = Math.Round(Delta2, ElevRounding).ToString

        Elev3 = Elev2 + Delta2
        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString

    End Sub

    ''' <summary>
    ''' Gives segment 2-3 the grade that reaches the held Elev3 from Elev2 over Dist2_3; e.g. 101 to
    ''' 103 over 20 gives delta 2 and grade 10. A zero distance gives an infinite or NaN grade.
    ''' </summary>
    Private Sub Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(ByVal Elev2 As Double, ByVal Dist2_3 As Double, ByVal Elev3 As Double)
        'grade and delta always go togther
        Dim Delta2 As Double
        Dim Grade2 As Double

        Delta2 = Elev3 - Elev2
        txtDelta2_3.Text = Math.Round(Delta2, ElevRounding).ToString

        Grade2 = Delta2 / Dist2_3 * 100
        Grade2_3Field.Grade = Grade2

    End Sub

    Private Sub chkLabelGrade_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLabelGrade.CheckedChanged
        GradeFieldsEnableOrDisable()
    End Sub

    Private Sub GradeFieldsEnableOrDisable()
        ' The label options and leader settings are usable only while grade labelling is checked.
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

    Private Sub frmPlaceBlock_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Code to load the point groups
        Dim MyList As New System.Collections.ArrayList
        ' Fills the point group list from the active document, skipping "_All Points", and sorts
        ' the names with the ArrayList default comparer before adding them.
        Dim oDoc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument

        For Each oGroup As Autodesk.AECC.Interop.Land.AeccPointGroup In oDoc.PointGroups

            If oGroup.Name <> "_All Points" Then
                MyList.Add(oGroup.Name)
            End If

        Next
        MyList.Sort()
        For Each item As String In MyList
            cboPointGroup.Items.Add(item)
        Next

    End Sub

    Private Sub cmdOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOptions.Click
        ' The form width grows or shrinks by the panel width, so the window size follows whether
        ' the options panel is shown.
        If gpOptions.Visible = True Then
            gpOptions.Visible = False
            Me.cmdOptions.Text = ">> Options >>"
            Me.Width = Me.Width - gpOptions.Width
        Else
            gpOptions.Visible = True
            Me.cmdOptions.Text = "<< Less <<"
            Me.Width = Me.Width + gpOptions.Width

        End If

    End Sub

#End Region

End Class
