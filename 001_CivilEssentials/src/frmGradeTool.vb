' Runs a dialog that works out elevations, grades in percent, rises (deltas) and distances along a
' run from point 1 through an optional break point 2 to point 3. SetInitialValues fills the
' controls from a ResultBuffer of named groups, and getInitialValues writes them back together
' with a ReturnCode. Each button that ends the dialog sets ReturnMethod and hides the form. While
' the form is open, TextChanged marks it dirty, and pressing Enter in a box or leaving it calls
' RecalcFields, which uses the checked grade option and the box named in WhichField to choose what
' to recompute. The hold-grade, hold-delta and no-break options collapse the form to one segment,
' the other options reopen the second segment, and GradeClass keeps each grade at full precision
' behind its rounded display.
Option Explicit On

Imports System.Windows.Forms
Imports System.Windows.Documents
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Linq
Public Class frmGradeTool
    ''' <summary>
    ''' Command word handed back as the ReturnCode group by getInitialValues: EXIT, PICK1, PICK2,
    ''' PICK3, PICKREFERENCELINE, REMOVEREFERENCELINE or GRADES, each set just before the form
    ''' hides.
    ''' </summary>
    Private ReturnMethod As String
    ''' <summary>
    ''' Raised by every TextChanged handler, programmatic writes included, and cleared by
    ''' RecalcFields; RecalcFields does nothing while it is False, so pressing Enter and then
    ''' leaving the same box recalculates only once.
    ''' </summary>
    Private IsDirty As Boolean
    ''' <summary>
    ''' Name of the box whose edit triggered the current recalculation; the strings must match the
    ''' Case labels in RecalcFields, or that edit recomputes nothing.
    ''' </summary>
    Private WhichField As String
    ''' <summary>
    ''' Total length from point 1 to point 3, taken at load as the sum of the two distance boxes;
    ''' the second distance is always derived as this total minus the first, e.g. 50 - 10 = 40.
    ''' </summary>
    Private Original_Distance As Double
    ''' <summary>
    ''' First-segment length used when a collapsed run is reopened; read from the buffer, it falls
    ''' back to 10 when not positive and is overwritten with the current first distance each time
    ''' CloseFields2_3 collapses the run.
    ''' </summary>
    Private Default_Distance As Double
    ''' <summary>
    ''' Full point-1-to-point-3 length from the buffer, put into Original_Distance only when
    ''' CloseFields2_3 releases a fixed point 2.
    ''' </summary>
    Private Distance_1_3 As Double
    ''' <summary>
    ''' First-segment grade used by HoldElevation when it reopens a collapsed run; CloseFields2_3
    ''' saves the current first grade here.
    ''' </summary>
    Private Default_Grade As Double
    ''' <summary>
    ''' Wrap the two grade boxes so reads return the unrounded grade until the user retypes it.
    ''' </summary>
    Private Grade1_2Field As GradeClass
    Private Grade2_3Field As GradeClass
    ''' <summary>
    ''' When True the first distance box is disabled and the options button hidden; CloseFields2_3
    ''' clears it, and getInitialValues writes the current value back.
    ''' </summary>
    Private Block_2_Location_fixed As Boolean
    Private SelectedPointGroup As String
    ''' <summary>
    ''' Digits after the decimal point passed to Math.Round for displayed elevations and deltas;
    ''' this and the two fields below are replaced in SetInitialValues.
    ''' </summary>
    Private ElevRounding As Integer = 3
    Private SlopeRounding As Integer = 4
    Private DistanceRounding As Integer = 3
    ' >>> class grade to manage controls needed for updating an entry
    Private Class GradeClass
        ''' <summary>
        ''' GradeClass pairs a grade text box, showing the grade rounded to SlopeRounding digits,
        ''' with a label showing it to four more digits and a second label that is shown and hidden
        ''' along with the first.
        ''' </summary>
        Dim myTextBox As TextBox
        Dim myLabelBox As Label
        Dim myLabelBoxb As Label
        Dim _Grade As Double
        ''' <summary>
        ''' Text the box held right after the last Grade assignment; while the box still holds it,
        ''' the stored full-precision grade is returned instead of the rounded text.
        ''' </summary>
        Dim _LastDisplayed As String = ""
        Dim _SlopeRounding
        Sub New(txtbox As TextBox, lblbox As Label, lblboxb As Label, SlopeRounding As Integer)
            myTextBox = txtbox
            myLabelBox = lblbox
            myLabelBoxb = lblboxb
            _SlopeRounding = SlopeRounding
        End Sub
        Public Property Grade As Double
            Get
                ' The current text is trimmed and upper-cased before the comparison, so spaces
                ' added around the number do not count as an edit; any other change makes the
                ' getter parse the box.
                If _LastDisplayed = myTextBox.Text.Trim.ToUpper Then
                    Grade = _Grade
                Else
                    ' Implicit String-to-Double conversion: text that is not a number throws
                    ' InvalidCastException, so the recalculation routines call BoxesHoldNumbers
                    ' before they read a grade.
                    Grade = myTextBox.Text
                End If
            End Get
            Set(value As Double)
                _Grade = value
                ' Math.Round accepts at most 15 digits, so a SlopeRounding above 11 makes this
                ' line throw. Example with SlopeRounding 4: 2.123456789 shows as 2.1235 in the box
                ' and 2.12345679 in the label.
                myLabelBox.Text = Math.Round(_Grade, _SlopeRounding + 4).ToString
                myTextBox.Text = Math.Round(_Grade, _SlopeRounding).ToString
                _LastDisplayed = myTextBox.Text
                ' The labels appear only when the extra digits matter: 2.5 rounds to the same
                ' value at both precisions and hides them, 2.123456789 does not and shows them.
                ' This ignores the Visible property, so assigning such a grade to a hidden field
                ' shows its labels.
                If Math.Round(_Grade, _SlopeRounding + 4) = Math.Round(_Grade, _SlopeRounding) Then
                    Me.myLabelBox.Visible = False
                    Me.myLabelBoxb.Visible = False
                Else
                    Me.myLabelBox.Visible = True
                    Me.myLabelBoxb.Visible = True
                End If
            End Set
        End Property
        Public Property Visible As Boolean

            Get
                ' Reports visible when either the box or the first label is shown.
                If myTextBox.Visible Or myLabelBox.Visible Then Return True
                Return False
            End Get
            Set(value As Boolean)
                myTextBox.Visible = value
                ' The labels follow value only when the grade has digits beyond the box's
                ' precision; otherwise they stay hidden whatever value is.
                If Math.Round(_Grade, _SlopeRounding) = Math.Round(_Grade, _SlopeRounding + 4) Then
                    Me.myLabelBox.Visible = False
                    Me.myLabelBoxb.Visible = False
                Else
                    myLabelBox.Visible = value
                    myLabelBoxb.Visible = value
                End If
            End Set


        End Property
    End Class
    ' <<<
    Public Sub SetInitialValues(ByVal MyResBuff As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)

        '>By default, initial value for returnMethod is exit
        ReturnMethod = "EXIT"

        ' load precision
        SlopeRounding = CEUtil.SlopePrecision()
        ' Elevation and distance precision are raised to at least one digit more than slope
        ' precision, e.g. slope 4 and elevation 2 give 5; the buffer overrides below replace these
        ' values without that floor.
        ElevRounding = Math.Max(CEUtil.ElevationPrecision(), SlopeRounding + 1)
        DistanceRounding = Math.Max(CEUtil.DistancePrecision(), SlopeRounding + 1)
        ' The following resbuff fields are stored differently and so determinations to how they are interrogated and their value ascertained will be made accordingly.
        ElevRounding = GetResBuffInteger(MyResBuff, "ElevationRounding", ElevRounding)
        ' The slope precision must be final before the GradeClass objects below are built, because
        ' each one copies it at construction.
        SlopeRounding = GetResBuffInteger(MyResBuff, "SlopeRounding", SlopeRounding)
        DistanceRounding = GetResBuffInteger(MyResBuff, "DistanceRounding", DistanceRounding)
        ' add fields to grade class
        Grade1_2Field = New GradeClass(txtGrade1_2, lblGrade1_2, lblGrade1_2b, SlopeRounding)
        Grade2_3Field = New GradeClass(txtGrade2_3, lblGrade2_3a, lblGrade2_3b, SlopeRounding)
        ' A missing or unrecognised group leaves point 2 free to move.
        Block_2_Location_fixed = GetResBuffBoolean(MyResBuff, "GT:Block_2_Location_fixed", False)
        ' The point group name is taken from the group's first item; when the group is absent, the
        ' combo box text is left as it is.
        Dim resultbuffergroup As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = CivilEssentials.ceResultBuffer.GetGroup(MyResBuff, "SelectedPointGroup")
        If resultbuffergroup IsNot Nothing Then
            SelectedPointGroup = resultbuffergroup.AsArray(0).Value
            cboPointGroup.Text = SelectedPointGroup
        End If
        ' The following resbuff fields use the helper routine

        SetControlText(MyResBuff, "GT:Block_1_Elevation", txtElev1, ElevRounding)
        ' This first pass fills the boxes before the grade option and the distance mode are
        ' restored, because checking those radio buttons fires handlers that read and rewrite
        ' these boxes. Assigning through GradeClass sets both the rounded box and the
        ' full-precision label; a missing group yields 0.
        Grade1_2Field.Grade = GetResBuffReal(MyResBuff, "GT:Block_1_2_Grade")
        SetControlText(MyResBuff, "GT:Block_1_2_Delta", txtDelta1_2, ElevRounding)
        SetControlText(MyResBuff, "GT:Block_1_2_Distance", txtDist1_2, DistanceRounding)
        SetControlText(MyResBuff, "GT:Block_2_Elevation", txtElev2, ElevRounding)
        Grade2_3Field.Grade = GetResBuffReal(MyResBuff, "GT:Block_2_3_Grade")
        SetControlText(MyResBuff, "GT:Block_2_3_Delta", txtDelta2_3, ElevRounding)
        SetControlText(MyResBuff, "GT:Block_2_3_Distance", txtDist2_3, DistanceRounding)
        SetControlText(MyResBuff, "GT:Block_3_Elevation", txtElev3, ElevRounding)
        ' The leader and text sizes are first shown to 3 digits; the second pass below reapplies
        ' them with DistanceRounding.
        SetControlText(MyResBuff, "GT:LeaderLength", txtLeaderLength, 3)
        SetControlText(MyResBuff, "GT:LeaderArrow", txtLeaderArrow, 3)
        SetControlText(MyResBuff, "GT:TextSize", txtTextSize, 3)
        SetCheckBox(MyResBuff, "GT:LabelGrade", chkLabelGrade)
        SetCheckBox(MyResBuff, "GT:ShowPercent", chkAppendPct)
        SetCheckBox(MyResBuff, "GT:ShowAtSymbol", chkShowAtSymbol)
        SetCheckBox(MyResBuff, "GT:ShowDelta", chkShowDelta)
        SetCheckBox(MyResBuff, "GT:ShowDistance", chkShowDistance)

        Dim ResultBufferGroup1 As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = CivilEssentials.ceResultBuffer.GetGroup(MyResBuff, "GT:GradeOption")
        ' Only a non-empty first item is matched, and an unknown string leaves the radio buttons
        ' unchanged. Setting Checked raises the matching CheckedChanged handler when the button
        ' was not already checked, which can collapse or reopen the second segment.
        If ResultBufferGroup1 IsNot Nothing AndAlso ResultBufferGroup1.AsArray(0).Value <> "" Then
            Dim GradeOption As String = ResultBufferGroup1.AsArray(0).Value
            Select Case GradeOption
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

        ResultBufferGroup1 = CivilEssentials.ceResultBuffer.GetGroup(MyResBuff, "GT:isPL")
        If ResultBufferGroup1 IsNot Nothing Then
            ' CBool converts the stored value, and a value that cannot convert throws
            ' InvalidCastException.
            If CBool(ResultBufferGroup1.AsArray(0).Value) Then
                ' Checking rbDistanceEntity raises its CheckedChanged handler whenever it was not
                ' already checked. That handler sets ReturnMethod to "PICKREFERENCELINE" and hides
                ' the form; ReturnMethod is set back to "EXIT" below.
                rbDistanceEntity.Checked = True
                ' Button6 returns the same PICKREFERENCELINE command when clicked.
                Me.Button6.Enabled = True
            Else
                ' Checking rbDistanceLinear likewise runs its handler, which sets ReturnMethod to
                ' REMOVEREFERENCELINE and hides the form.
                rbDistanceLinear.Checked = True
            End If
        End If
        ' Discards whatever the radio handlers above set, so loading values never reports a
        ' command.
        ReturnMethod = "EXIT"
        ResultBufferGroup1 = CivilEssentials.ceResultBuffer.GetGroup(MyResBuff, "UseBlock")
        If Not ResultBufferGroup1 Is Nothing Then
            ' Compared case-insensitively; any UseBlock value other than BLOCK shows the leader
            ' and text-size controls, and a missing group leaves them as they are.
            If (ResultBufferGroup1.AsArray(0).Value).ToString.ToUpper = "BLOCK" Then
                Me.txtLeaderLength.Visible = False
                Me.txtLeaderArrow.Visible = False
                Me.txtTextSize.Visible = False
                Me.lblTextSize.Visible = False
                Me.lblLeaderArrow.Visible = False
                Me.lblLeaderLength.Visible = False
            Else
                Me.txtLeaderLength.Visible = True
                Me.txtLeaderArrow.Visible = True
                Me.txtTextSize.Visible = True
                Me.lblTextSize.Visible = True
                Me.lblLeaderArrow.Visible = True
                Me.lblLeaderLength.Visible = True
            End If
        End If

        ' The second pass reloads every stored value over what the option handlers computed from
        ' partly loaded data, so the dialog opens showing the buffer's numbers.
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
        ' Called directly because the CheckedChanged handler runs only when the check state
        ' actually changes.
        GradeFieldsEnableOrDisable()
        SetCheckBox(MyResBuff, "GT:ShowPercent", chkAppendPct)
        SetCheckBox(MyResBuff, "GT:ShowAtSymbol", chkShowAtSymbol)
        SetCheckBox(MyResBuff, "GT:ShowDelta", chkShowDelta)
        SetCheckBox(MyResBuff, "GT:ShowDistance", chkShowDistance)

        ' Reads the just-restored boxes, and CDbl throws if either holds text that is not a
        ' number. Example: distances 10 and 40 give 50.
        Original_Distance = CDbl(txtDist1_2.Text) + CDbl(txtDist2_3.Text)
        Default_Distance = GetResBuffReal(MyResBuff, "GT:Default_Distance")
        Distance_1_3 = GetResBuffReal(MyResBuff, "GT:Block_1_3_Distance")
        ' A missing group reads as 0 and so also falls back to 10.
        If Default_Distance <= 0 Then
            Default_Distance = 10 'arbitrary distance as default spacing
        End If
        ' A missing grade reads as 0, so a reopened run starts flat unless a collapse has saved a
        ' grade.
        Default_Grade = GetResBuffReal(MyResBuff, "GT:Default_Grade")
    End Sub
    ''' <summary>
    ''' Returns the first item of the named group as a Double. The two numeric type codes are
    ''' converted when IsNumeric accepts the value, and a type 5005 string is converted with CDbl
    ''' when it is not empty. Every other case, including a missing group, gives 0.0, and a
    ''' non-empty string that is not a number throws from CDbl.
    ''' </summary>
    Public Function GetResBuffReal(ByVal MyResBuff As Autodesk.AutoCAD.DatabaseServices.ResultBuffer, ByVal FieldName As String) As Double

        Dim ResultBufferGroup As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = CivilEssentials.ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If Not ResultBufferGroup Is Nothing Then
            If ResultBufferGroup.AsArray(0).TypeCode = 5003 Or ResultBufferGroup.AsArray(0).TypeCode = 5001 Then
                'integer and real values types
                If Not IsNumeric(ResultBufferGroup.AsArray(0).Value) Then
                    Return 0.0
                Else
                    Return CDbl(ResultBufferGroup.AsArray(0).Value)
                End If
            ElseIf ResultBufferGroup.AsArray(0).TypeCode = 5005 Then
                ' string value

                If ResultBufferGroup.AsArray(0).Value <> "" Then
                    Return CDbl(ResultBufferGroup.AsArray(0).Value)
                End If
            End If
        End If
        Return 0.0
    End Function
    ''' <summary>
    ''' Does the same lookup for integers, but only code 5003 counts as numeric here, so 5001 falls
    ''' to the default. Strings go through CInt, which rounds half to even, so "2.5" becomes 2, and
    ''' every unhandled case returns DefaultValue.
    ''' </summary>
    Public Function GetResBuffInteger(ByVal MyResBuff As Autodesk.AutoCAD.DatabaseServices.ResultBuffer, ByVal FieldName As String, ByVal DefaultValue As Integer) As Integer

        Dim ResultBufferGroup As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = CivilEssentials.ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If Not ResultBufferGroup Is Nothing Then
            If ResultBufferGroup.AsArray(0).TypeCode = 5003 Then
                If Not IsNumeric(ResultBufferGroup.AsArray(0).Value) Then
                    Return DefaultValue
                Else
                    Return CInt(ResultBufferGroup.AsArray(0).Value)
                End If
            ElseIf ResultBufferGroup.AsArray(0).TypeCode = 5005 Then
                ' string value

                If ResultBufferGroup.AsArray(0).Value <> "" Then
                    Return CInt(ResultBufferGroup.AsArray(0).Value)
                End If
            End If
        End If
        Return DefaultValue
    End Function
    ''' <summary>
    ''' The answer comes from the type code alone, not the stored value: 5021 gives True, 5019 gives
    ''' False, and anything else or a missing group gives DefaultValue.
    ''' </summary>
    Public Function GetResBuffBoolean(ByVal MyResBuff As Autodesk.AutoCAD.DatabaseServices.ResultBuffer, ByVal FieldName As String, ByVal DefaultValue As Boolean) As Boolean

        Dim ResultBufferGroup As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = CivilEssentials.ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If Not ResultBufferGroup Is Nothing Then
            If ResultBufferGroup.AsArray(0).TypeCode = 5021 Then
                Return True
            ElseIf ResultBufferGroup.AsArray(0).TypeCode = 5019 Then
                Return False
            End If
        End If
        Return DefaultValue
    End Function
    ''' <summary>
    ''' Numeric codes are rounded to RoundPrecision, e.g. 101.23456 at 3 digits shows 101.235, and
    ''' non-empty strings are copied unrounded. A missing group leaves the box's text as it was, and
    ''' a box that ends up empty is set to "0" so the load-time CDbl and BoxesHoldNumbers see a
    ''' number.
    ''' </summary>
    Public Sub SetControlText(ByVal MyResBuff As Autodesk.AutoCAD.DatabaseServices.ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As System.Windows.Forms.TextBox, RoundPrecision As Integer)

        Dim ResultBufferGroup As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = CivilEssentials.ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If Not ResultBufferGroup Is Nothing Then
            If ResultBufferGroup.AsArray(0).TypeCode = 5003 Or ResultBufferGroup.AsArray(0).TypeCode = 5001 Then
                Mycontrol.Text = Math.Round(ResultBufferGroup.AsArray(0).Value, RoundPrecision).ToString()
            End If
            If ResultBufferGroup.AsArray(0).TypeCode = 5005 Then
                ' string value
                If ResultBufferGroup.AsArray(0).Value <> "" Then
                    Mycontrol.Text = ResultBufferGroup.AsArray(0).Value
                End If
            End If
        End If
        If Mycontrol.Text = "" Then Mycontrol.Text = "0"
    End Sub
    ''' <summary>
    ''' Only code 5021 changes the box, taking Checked from the stored value; a 5019 group or a
    ''' missing one leaves the check state as it was, unlike GetResBuffBoolean.
    ''' </summary>
    Public Sub SetCheckBox(ByVal MyResBuff As Autodesk.AutoCAD.DatabaseServices.ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As System.Windows.Forms.CheckBox)
        Dim ResultBufferGroup As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = CivilEssentials.ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If ResultBufferGroup IsNot Nothing Then
            If ResultBufferGroup.AsArray(0).TypeCode = 5021 Then
                Mycontrol.Checked = ResultBufferGroup.AsArray(0).Value
            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds a new buffer from the current form. It reads each text box through GetControlText and
    ''' each grade through GradeClass, so an untouched grade keeps full precision. It then adds the
    ''' checked grade option, the distance mode, ReturnMethod as ReturnCode, the point-2 flag and
    ''' the combo box text.
    ''' </summary>
    Public Function getInitialValues() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim myresultbuff As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = New ResultBuffer()
        GetControlText(myresultbuff, "GT:Block_1_Elevation", txtElev1)
        CivilEssentials.ceResultBuffer.AddDecimalToResult(myresultbuff, "GT:Block_1_2_Grade", Grade1_2Field.Grade)
        GetControlText(myresultbuff, "GT:Block_1_2_Delta", txtDelta1_2)
        GetControlText(myresultbuff, "GT:Block_1_2_Distance", txtDist1_2)
        GetControlText(myresultbuff, "GT:Block_2_Elevation", txtElev2)
        CivilEssentials.ceResultBuffer.AddDecimalToResult(myresultbuff, "GT:Block_2_3_Grade", Grade2_3Field.Grade)
        GetControlText(myresultbuff, "GT:Block_2_3_Delta", txtDelta2_3)
        GetControlText(myresultbuff, "GT:Block_2_3_Distance", txtDist2_3)
        GetControlText(myresultbuff, "GT:Block_3_Elevation", txtElev3)
        GetControlText(myresultbuff, "GT:LeaderLength", txtLeaderLength)
        GetControlText(myresultbuff, "GT:LeaderArrow", txtLeaderArrow)
        GetControlText(myresultbuff, "GT:TextSize", txtTextSize)
        GetCheckBox(myresultbuff, "GT:LabelGrade", chkLabelGrade)
        GetCheckBox(myresultbuff, "GT:ShowPercent", chkAppendPct)
        GetCheckBox(myresultbuff, "GT:ShowAtSymbol", chkShowAtSymbol)
        GetCheckBox(myresultbuff, "GT:ShowDelta", chkShowDelta)
        GetCheckBox(myresultbuff, "GT:ShowDistance", chkShowDistance)
        Dim myGradeOptions As String
        If rbHoldGrade.Checked Then myGradeOptions = "Hold Grade"
        If rbHoldDelta.Checked Then myGradeOptions = "Hold Delta"
        If rbHoldDistance.Checked Then myGradeOptions = "Hold Distance"
        If rbInterpolate.Checked Then myGradeOptions = "Interpolate"
        If rbNoBreak.Checked Then myGradeOptions = "No Break"
        If rbHoldElevation.Checked Then myGradeOptions = "Hold Elevation"
        CivilEssentials.ceResultBuffer.AddStringToResult(myresultbuff, "GT:GradeOption", myGradeOptions)
        If rbDistanceEntity.Checked Then
            CivilEssentials.ceResultBuffer.AddBooleanToResult(myresultbuff, "GT:isPL", True)
        Else
            CivilEssentials.ceResultBuffer.AddBooleanToResult(myresultbuff, "GT:isPL", False)
        End If
        ' ReturnMethod holds the command chosen by the last button before the form hid.
        CivilEssentials.ceResultBuffer.AddStringToResult(myresultbuff, "ReturnCode", ReturnMethod)
        CivilEssentials.ceResultBuffer.AddBooleanToResult(myresultbuff, "GT:Block_2_Location_fixed", Block_2_Location_fixed)
        ' Also refreshes the field from the combo box, so a typed or picked group is kept.
        SelectedPointGroup = cboPointGroup.Text
        CivilEssentials.ceResultBuffer.AddStringToResult(myresultbuff, "SelectedPointGroup", SelectedPointGroup)
        Return myresultbuff
    End Function
    ''' <summary>
    ''' CDbl followed by CDec: text that is not a number throws InvalidCastException, which is why
    ''' cmdClose checks the boxes before reading them.
    ''' </summary>
    Public Sub GetControlText(ByRef MyResBuff As Autodesk.AutoCAD.DatabaseServices.ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As System.Windows.Forms.TextBox)
        CivilEssentials.ceResultBuffer.AddDecimalToResult(MyResBuff, FieldName, CDec(CDbl(Mycontrol.Text)))
    End Sub
    Public Sub GetCheckBox(ByRef MyResBuff As Autodesk.AutoCAD.DatabaseServices.ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As System.Windows.Forms.CheckBox)
        CivilEssentials.ceResultBuffer.AddBooleanToResult(MyResBuff, FieldName, Mycontrol.Checked)
    End Sub
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
    End Sub
    ''' <summary>
    ''' Closes only after every box checks as a number, storing the form's left and top under the
    ''' current user's registry key and setting ReturnMethod to EXIT before hiding.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Dim regKey As Microsoft.Win32.RegistryKey
        regKey = Microsoft.Win32.Registry.CurrentUser
        ' Nothing is read back while any box holds text that is not a number; the dialog stays open.
        If Not (BoxesHoldNumbers() AndAlso IsNumeric(txtLeaderLength.Text) AndAlso IsNumeric(txtLeaderArrow.Text) AndAlso IsNumeric(txtTextSize.Text)) Then Exit Sub
        getInitialValues()
        Dim subKey As Microsoft.Win32.RegistryKey
        If subKey Is Nothing Then
            subKey = regKey.CreateSubKey("Software\Civil Essentials\Grade Tool")
        End If
        If Not subKey Is Nothing Then
            ' The position is saved as two DWORD values named x and y.
            subKey.SetValue("x", Me.Left, Microsoft.Win32.RegistryValueKind.DWord)
            subKey.SetValue("y", Me.Top, Microsoft.Win32.RegistryValueKind.DWord)
            subKey.Close()
        End If

        ReturnMethod = "EXIT"

        Me.Hide()
    End Sub
    ''' <summary>
    ''' Each pick button only records which point to pick and hides the form; the entered values
    ''' stay in the controls for getInitialValues.
    ''' </summary>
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
        ReturnMethod = "PICKREFERENCELINE"
        Me.Hide()

    End Sub
    ''' <summary>
    ''' Fires only when the check state changes, including when SetInitialValues checks the button;
    ''' unchecking does nothing here.
    ''' </summary>
    Private Sub rbDistanceEntity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDistanceEntity.CheckedChanged
        If rbDistanceEntity.Checked = True Then
            ReturnMethod = "PICKREFERENCELINE"
            Me.Hide()
        End If
    End Sub
    Private Sub rbDistanceLinear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDistanceLinear.CheckedChanged
        If rbDistanceLinear.Checked = True Then
            ReturnMethod = "REMOVEREFERENCELINE"
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' The two-point options are swapped for hold distance first, and that handler reopens the
    ''' second segment through HoldElevation, so a grades request from a collapsed run first gets
    ''' its second segment back.
    ''' </summary>
    Private Sub cmdGrades_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrades.Click
        If rbHoldGrade.Checked Or rbNoBreak.Checked Or rbHoldDelta.Checked Then
            rbHoldDistance.Checked = True
        End If
        ReturnMethod = "GRADES"
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Looks up the help file through the host's file search relative to the active drawing and
    ''' opens the grade tool topic; any exception from either step is swallowed and the dialog stays
    ''' as it is.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim ActiveDwg As Database = ceDatabase.GetCurDwg
        Try
            Dim CEchmFileName As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", ActiveDwg, FindFileHint.Default)
            System.Windows.Forms.Help.ShowHelp(cmdHelp, CEchmFileName, "grade-tool.htm")
        Catch Ex As System.Exception
            'Do Nothing just skip it
        End Try
    End Sub
    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
    End Sub
    Private Sub rbHoldDelta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldDelta.CheckedChanged
        If rbHoldDelta.Checked = True Then
            ' The three two-point options collapse the run only when the third point is showing,
            ' so switching among them does not redo the collapse.
            If txtElev3.Visible = True Then CloseFields2_3()
        End If
    End Sub
    Private Sub rbHoldGrade_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldGrade.CheckedChanged
        If rbHoldGrade.Checked = True Then
            If txtElev3.Visible = True Then CloseFields2_3()
        End If
    End Sub
    Private Sub rbHoldDistance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldDistance.CheckedChanged
        If rbHoldDistance.Checked = True Then
            ' Hold distance and hold elevation share one routine that reopens the second segment.
            HoldElevation()
        End If
    End Sub
    Private Sub rbNoBreak_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNoBreak.CheckedChanged
        If rbNoBreak.Checked = True Then
            If txtElev3.Visible = True Then CloseFields2_3()
        End If
    End Sub
    Private Sub rbHoldElevation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHoldElevation.CheckedChanged
        If rbHoldElevation.Checked = True Then
            HoldElevation()
        End If
    End Sub
    Private Sub rbInterpolate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInterpolate.CheckedChanged
        If rbInterpolate.Checked = True Then
            Interpolate()
        End If
    End Sub
    ''' <summary>
    ''' Reopens the second segment with the second grade locked to the first, and gives both the
    ''' straight-line grade from point 1 to point 3 over Original_Distance. Example: Elev1 100,
    ''' Elev3 102, Original_Distance 50 and a first distance of 10 give grade 4, Elev2 100.4, a
    ''' second distance of 40 and Elev3 back at 102.
    ''' </summary>
    Private Sub Interpolate()
        ' Nothing is recalculated while any box holds text that is not a number.
        If Not BoxesHoldNumbers() Then Exit Sub
        ' The box values are captured before any box is rewritten below, so the later text
        ' assignments do not change these locals.
        Dim Elev1 As Double = txtElev1.Text
        Dim Grade1_2 As Double
        Dim Dist1_2 As Double = txtDist1_2.Text
        Dim Delta1_2 As Double = txtDelta1_2.Text
        Dim Elev2 As Double = txtElev2.Text
        Dim Grade2_3 As Double
        Dim Dist2_3 As Double = txtDist2_3.Text
        Dim Delta2_3 As Double = txtDelta2_3.Text
        Dim Elev3 As Double = txtElev3.Text
        Grade1_2 = Grade1_2Field.Grade

        Grade2_3 = Grade2_3Field.Grade

        txtDist2_3.Visible = True
        lblDist2_3.Visible = True
        txtDelta2_3.Visible = True
        lblDelta2_3.Visible = True
        Grade2_3Field.Visible = True
        txtElev3.Visible = True
        lblElev3.Visible = True
        cmdPick3.Visible = True
        ' Only the box is overwritten; the Elev3 local keeps the value read above.
        txtElev3.Text = txtElev2.Text
        txtDist2_3.Enabled = False

        ' A fixed point 2 keeps the first distance locked and hides the options.
        If Block_2_Location_fixed Then
            txtDist1_2.Enabled = False
            cmdOptions.Visible = False
        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True
        End If

        ' The second grade box is disabled because interpolation sets the second grade equal to
        ' the first.
        txtGrade2_3.Enabled = False

        ' A first distance equal to the whole length marks the collapsed layout left by
        ' CloseFields2_3, so the break is moved to Default_Distance.
        If Dist1_2 = Original_Distance Then
            Dist1_2 = Default_Distance
        End If
        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
        Dist2_3 = Original_Distance - Dist1_2
        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
        ' A zero Elev3 also marks the collapsed layout, where the end elevation sits in the point
        ' 2 box.
        If Elev3 = 0 Then
            Elev3 = Elev2
        End If
        ' The grade is rounded to SlopeRounding digits before use, so the recomputed Elev3 can
        ' miss the target slightly: a rise of 1 over 30 gives 3.3333, and Elev3 comes back as
        ' 100.99999 at five elevation digits instead of 101.
        Grade1_2 = Math.Round(((Elev3 - Elev1) / Original_Distance * 100), SlopeRounding)
        Grade2_3 = Grade1_2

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
    ''' Reopens the second segment with both grades editable. Only when the end elevation box reads
    ''' 0, the collapsed layout, does it split the run: point 2 goes Default_Distance along at
    ''' Default_Grade, and the second segment is regraded to reach the end elevation held in the
    ''' point 2 box. Example: Elev1 100, end 102, Original_Distance 50, Default_Distance 10 and
    ''' Default_Grade 2 give Elev2 100.2, a second distance of 40, delta 1.8 and grade 4.5.
    ''' </summary>
    Private Sub HoldElevation()
        ' Nothing is recalculated while any box holds text that is not a number.
        If Not BoxesHoldNumbers() Then Exit Sub
        Dim Elev1 As Double = txtElev1.Text
        Dim Grade1_2 As Double
        Dim Dist1_2 As Double = txtDist1_2.Text
        Dim Delta1_2 As Double = txtDelta1_2.Text
        Dim Elev2 As Double = txtElev2.Text
        Dim Grade2_3 As Double
        Dim Dist2_3 As Double = txtDist2_3.Text
        Dim Delta2_3 As Double = txtDelta2_3.Text
        Dim Elev3 As Double = txtElev3.Text
        Grade1_2 = Grade1_2Field.Grade

        Grade2_3 = Grade2_3Field.Grade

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
        ' Unlike interpolation, these options let the second grade be typed.
        txtGrade2_3.Enabled = True
        ' Zero is the collapsed marker, so an end elevation of exactly 0 is handled the same way.
        If Elev3 = 0 Then
            ' Saves the end elevation before Elev2 is recomputed, because the second delta is
            ' measured against it.
            Dim Hold_Elev2 As Double = Elev2
            txtElev3.Text = txtElev2.Text
            Dist1_2 = Default_Distance
            txtDist1_2.Text = CStr(Math.Round(Dist1_2, DistanceRounding))


            Grade1_2 = Default_Grade
            Grade1_2Field.Grade = Grade1_2

            Delta1_2 = Dist1_2 * (Grade1_2 / 100)
            txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
            Elev2 = Elev1 + Delta1_2
            txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString

            Dist2_3 = Original_Distance - Dist1_2
            txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString

            Delta2_3 = Hold_Elev2 - Elev2
            txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString

            ' A second distance of 0, which happens when Default_Distance equals the whole length,
            ' makes this Double division give Infinity or NaN rather than throw.
            Grade2_3 = Delta2_3 / Dist2_3 * 100
            Grade2_3Field.Grade = Grade2_3
        End If

    End Sub
    ''' <summary>
    ''' Collapses the run to one segment from point 1 straight to the end elevation, which moves
    ''' into the point 2 box, then zeroes and hides every second-segment control and locks the first
    ''' distance. Example: Elev1 100, Elev3 102 and Original_Distance 50 give distance 50, delta 2
    ''' and grade 4.
    ''' </summary>
    Private Sub CloseFields2_3()
        ' Nothing is recalculated while any box holds text that is not a number.
        If Not BoxesHoldNumbers() Then Exit Sub
        'recalc grade 1_2 and elevation and delta1_2
        Default_Distance = txtDist1_2.Text
        ' Along with the first distance saved above, the current first grade is kept so
        ' HoldElevation can rebuild the same split when the run is reopened.
        Default_Grade = Grade1_2Field.Grade
        Dim Elev1 As Double = txtElev1.Text
        Dim Grade1_2 As Double
        Dim Dist1_2 As Double = txtDist1_2.Text
        Dim Delta1_2 As Double = txtDelta1_2.Text
        Dim Elev2 As Double = txtElev2.Text
        Dim Grade2_3 As Double
        Dim Dist2_3 As Double = txtDist2_3.Text
        Dim Delta2_3 As Double = txtDelta2_3.Text
        Dim Elev3 As Double = txtElev3.Text
        Grade1_2 = Grade1_2Field.Grade

        Grade2_3 = Grade2_3Field.Grade

        ' A fixed point 2 is released here, and the full length then comes from the buffer's point
        ' 1 to 3 distance instead of the sum of the two segments.
        If Block_2_Location_fixed Then
            Block_2_Location_fixed = False
            Original_Distance = Distance_1_3
        End If
        ' Copied as text, so the end elevation keeps the digits it showed.
        txtElev2.Text = txtElev3.Text
        Dist1_2 = Original_Distance
        Delta1_2 = Elev3 - Elev1
        Grade1_2 = Delta1_2 / Dist1_2 * 100
        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
        Grade1_2Field.Grade = Grade1_2
        txtDist2_3.Text = "0"
        txtDelta2_3.Text = "0"
        ' The grade is zeroed before the field is hidden; zero rounds the same at both precisions,
        ' so its labels hide as well.
        Grade2_3Field.Grade = 0
        txtElev3.Text = "0"
        txtDist2_3.Visible = False
        lblDist2_3.Visible = False
        txtDelta2_3.Visible = False
        lblDelta2_3.Visible = False

        Grade2_3Field.Visible = False
        txtElev3.Visible = False
        lblElev3.Visible = False
        cmdPick3.Visible = False
        ' With one segment the distance equals the whole length, so its box is locked and the
        ' options hidden.
        txtDist1_2.Enabled = False
        cmdOptions.Visible = False
    End Sub
    ''' <summary>
    ''' Every box marks the form dirty on any text change, including values written by the
    ''' recalculation code.
    ''' </summary>
    Private Sub txtElev1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtElev1.TextChanged
        IsDirty = True
    End Sub
    Private Sub txtDist1_2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDist1_2.TextChanged
        IsDirty = True
    End Sub
    Private Sub txtDelta1_2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta1_2.TextChanged
        IsDirty = True
    End Sub
    Private Sub txtGrade1_2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGrade1_2.TextChanged
        IsDirty = True
    End Sub
    Private Sub txtElev2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtElev2.TextChanged
        IsDirty = True
    End Sub
    Private Sub txtDist2_3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDist2_3.TextChanged
        IsDirty = True
    End Sub
    Private Sub txtDelta2_3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta2_3.TextChanged
        IsDirty = True
    End Sub
    Private Sub txtGrade2_3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGrade2_3.TextChanged
        IsDirty = True
    End Sub
    Private Sub txtElev3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtElev3.TextChanged
        IsDirty = True
    End Sub
    ''' <summary>
    ''' Enter triggers the same recalculation as leaving the box, and SuppressKeyPress keeps the key
    ''' from being processed further.
    ''' </summary>
    Private Sub txtElev1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev1.KeyDown
        If Not e.KeyCode = Keys.Enter Then
            Exit Sub
        End If
        e.SuppressKeyPress = True
        WhichField = "txtElev1"
        RecalcFields()
    End Sub
    ''' <summary>
    ''' Leaving the box recalculates too; after an Enter the dirty flag is already clear, so nothing
    ''' runs twice.
    ''' </summary>
    Private Sub txtElev1_LostFocus(sender As Object, e As System.EventArgs) Handles txtElev1.LostFocus
        WhichField = "txtElev1"
        RecalcFields()
    End Sub
    Private Sub txtElev2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev2.KeyDown
        If Not e.KeyCode = Keys.Enter Then
            Exit Sub
        End If
        e.SuppressKeyPress = True
        WhichField = "txtElev2"
        RecalcFields()
    End Sub
    Private Sub txtElev2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev2.LostFocus
        WhichField = "txtElev2"
        RecalcFields()
    End Sub
    Private Sub txtElev3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev3.KeyDown
        If Not e.KeyCode = Keys.Enter Then
            Exit Sub
        End If
        e.SuppressKeyPress = True
        WhichField = "txtElev3"
        RecalcFields()
    End Sub
    Private Sub txtElev3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElev3.LostFocus
        WhichField = "txtElev3"
        RecalcFields()
    End Sub
    Private Sub txtDist1_2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDist1_2.KeyDown
        If Not e.KeyCode = Keys.Enter Then
            Exit Sub
        End If
        e.SuppressKeyPress = True
        WhichField = "txtDist1_2"
        RecalcFields()
    End Sub

    Private Sub txtDist1_2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist1_2.LostFocus
        WhichField = "txtDist1_2"
        RecalcFields()
    End Sub
    Private Sub txtDist2_3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDist2_3.KeyDown
        If Not e.KeyCode = Keys.Enter Then
            Exit Sub
        End If
        e.SuppressKeyPress = True
        WhichField = "txtDist2_3"
        RecalcFields()
    End Sub
    Private Sub txtDist2_3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDist2_3.LostFocus
        WhichField = "txtDist2_3"
        RecalcFields()
    End Sub
    Private Sub txtDelta1_2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDelta1_2.KeyDown
        If Not e.KeyCode = Keys.Enter Then
            Exit Sub
        End If
        e.SuppressKeyPress = True
        WhichField = "txtDelta1_2"
        RecalcFields()
    End Sub
    Private Sub txtDelta1_2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelta1_2.LostFocus
        WhichField = "txtDelta1_2"
        RecalcFields()
    End Sub
    Private Sub txtDelta2_3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDelta2_3.KeyDown
        If Not e.KeyCode = Keys.Enter Then
            Exit Sub
        End If
        e.SuppressKeyPress = True
        WhichField = "txtDelta2_3"
        RecalcFields()
    End Sub
    Private Sub txtDelta2_3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelta2_3.LostFocus
        WhichField = "txtDelta2_3"
        RecalcFields()
    End Sub
    Private Sub txtGrade1_2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGrade1_2.KeyDown
        If Not e.KeyCode = Keys.Enter Then
            Exit Sub
        End If
        e.SuppressKeyPress = True
        WhichField = "txtGrade1_2"
        RecalcFields()
    End Sub
    Private Sub txtGrade1_2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGrade1_2.LostFocus
        WhichField = "txtGrade1_2"
        RecalcFields()
    End Sub
    Private Sub txtGrade2_3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGrade2_3.KeyDown
        If Not e.KeyCode = Keys.Enter Then
            Exit Sub
        End If
        e.SuppressKeyPress = True
        WhichField = "txtGrade2_3"
        RecalcFields()
    End Sub
    Private Sub txtGrade2_3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGrade2_3.LostFocus
        WhichField = "txtGrade2_3"
        RecalcFields()
    End Sub
    ''' <summary>
    ''' True when every elevation, distance, delta and grade box holds a number.
    ''' </summary>
    Private Function BoxesHoldNumbers() As Boolean
        ' The leader and text-size boxes are not part of this test; cmdClose checks them
        ' separately.
        Return IsNumeric(txtElev1.Text) AndAlso IsNumeric(txtElev2.Text) AndAlso IsNumeric(txtElev3.Text) _
            AndAlso IsNumeric(txtDist1_2.Text) AndAlso IsNumeric(txtDelta1_2.Text) _
            AndAlso IsNumeric(txtDist2_3.Text) AndAlso IsNumeric(txtDelta2_3.Text) _
            AndAlso IsNumeric(txtGrade1_2.Text) AndAlso IsNumeric(txtGrade2_3.Text)
    End Function

    ''' <summary>
    ''' Recomputes from the box named in WhichField, according to the grade option. The three
    ''' two-point options adjust only the first segment. Hold distance and hold elevation do the
    ''' same and then regrade the second segment so the end elevation stays put. Interpolate keeps
    ''' both grades on the straight line from point 1 to point 3 where it can. Edits to boxes a mode
    ''' does not handle change nothing, and a few cases only show a message.
    ''' </summary>
    Private Sub RecalcFields()
        If IsDirty = True Then
            ' Nothing is recalculated while any box holds text that is not a number.
            If Not BoxesHoldNumbers() Then Exit Sub
            ' Cleared here and again at the end, because every box written below fires TextChanged
            ' and raises the flag again.
            IsDirty = False
            Dim Elev1 As Double = txtElev1.Text
            Dim Grade1_2 As Double
            Dim Dist1_2 As Double = txtDist1_2.Text
            Dim Delta1_2 As Double = txtDelta1_2.Text
            Dim Elev2 As Double = txtElev2.Text
            Dim Grade2_3 As Double
            Dim Dist2_3 As Double = txtDist2_3.Text
            Dim Delta2_3 As Double = txtDelta2_3.Text
            Dim Elev3 As Double = txtElev3.Text
            ' Read through GradeClass so an unedited grade is used at full precision.
            Grade1_2 = Grade1_2Field.Grade

            Grade2_3 = Grade2_3Field.Grade
            ' These three options share the same arithmetic here.
            If rbHoldGrade.Checked Or rbNoBreak.Checked Or rbHoldDelta.Checked Then
                Select Case WhichField
                    Case "txtElev1"
                        ' Changing Elev1 keeps the first delta, so point 2 moves by the same
                        ' amount: Elev1 going from 100 to 101 with delta 0.4 gives Elev2 101.4.
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                    Case "txtDist1_2"
                        MsgBox("Changed Dist 1 to 2 on no break, hold grade, hold delta ")
                    Case "txtDelta1_2"
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        ' Grade is rise over run times 100: a rise of 0.5 over 20 gives 2.5.
                        Grade1_2 = Delta1_2 / Dist1_2 * 100
                        Grade1_2Field.Grade = Grade1_2

                    Case "txtGrade1_2"
                        Grade1_2Field.Grade = Grade1_2
                        Delta1_2 = (Grade1_2 / 100) * Dist1_2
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
            ' The first segment uses the same arithmetic as above, then the second segment is
            ' regraded so that Elev3, as read before any change, stays where it was.
            If rbHoldDistance.Checked Or rbHoldElevation.Checked Then
                Select Case WhichField
                    Case "txtElev1"
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case "txtDist1_2"
                        ' Moving point 2 keeps the first grade and lengthens or shortens the
                        ' second segment to match. With Original_Distance 50, changing the
                        ' distance from 10 to 20 at grade 2 gives Elev2 100.4 from Elev1 100 and a
                        ' second distance of 30; reaching Elev3 102 then needs delta 1.6, grade
                        ' about 5.3333.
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

                    Case "txtDelta2_3"
                        ' Editing the second delta or the second grade moves the end elevation
                        ' rather than point 2.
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
            If rbInterpolate.Checked Then
                'Interpolating results in both grades having the same slope due to the requirement to have a vertical curve
                'that will fit entirely between Elev1 and Elev3 when the points are at their current location.
                Dim InterpolatedGrade As Double = Math.Round(((Elev3 - Elev1) / Original_Distance * 100), SlopeRounding)
                Select Case WhichField
                    ' An Elev1 edit puts both grades on the new straight line; when the two
                    ' distances add up to Original_Distance, Elev3 comes back to its entered value
                    ' apart from rounding.
                    Case "txtElev1"
                        Grade1_2 = InterpolatedGrade
                        Grade2_3 = InterpolatedGrade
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
                    ' Moving point 2 keeps the first grade and regrades the second segment to
                    ' Elev3, so after this the two grades can differ.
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
                        ' Point 2 slides along the first grade to the new delta: delta 0.8 at
                        ' grade 4 gives a distance of 20. A zero grade makes the Double division
                        ' give Infinity or NaN.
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
                        Grade2_3 = Grade1_2
                        Grade2_3Field.Grade = Grade2_3
                        Delta2_3 = (Grade2_3 / 100) * Dist2_3
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                        Elev3 = Elev2 + Delta2_3
                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString

                    ' The distances are solved from the first grade, but neither grade box is
                    ' updated.
                    Case "txtElev2"
                        Delta1_2 = Elev2 - Elev1
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Dist1_2 = Delta1_2 / (Grade1_2 / 100)
                        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
                        Dist2_3 = Original_Distance - Dist1_2
                        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
                        Delta2_3 = Elev3 - Elev2
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                    Case "txtDist2_3"
                        MsgBox("Distance 2 3 changed")
                    ' Editing the second delta works backwards from the fixed Elev3: it places
                    ' point 2, solves the second distance from the second grade, gives the rest of
                    ' the length to the first segment and moves Elev1 to match.
                    Case "txtDelta2_3"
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
                    ' An Elev3 edit regrades both segments to the straight line and works back to
                    ' Elev1. With Elev3 103 from Elev1 100 over 50, the grade is 6, a second
                    ' distance of 40 puts Elev2 at 100.6, and Elev1 comes back to 100.
                    Case "txtElev3"
                        Grade1_2 = InterpolatedGrade
                        Grade2_3 = InterpolatedGrade
                        Grade1_2Field.Grade = Grade1_2
                        Grade2_3Field.Grade = Grade2_3
                        Delta2_3 = (Grade2_3 / 100) * Dist2_3
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                        Elev2 = Elev3 - Delta2_3
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Delta1_2 = Dist1_2 * (Grade1_2 / 100)
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev1 = Elev2 - Delta1_2
                        txtElev1.Text = Math.Round(Elev1, ElevRounding).ToString
                End Select

            End If
            IsDirty = False
        End If
    End Sub
    Private Sub Recalc_Elev3_using_Elev2_and_Grade_2_3(ByVal Elev2 As Double, ByVal Grade2_3 As Double, ByVal Dist2_3 As Double, ByVal Elev3 As Double)
        Dim Delta2_3 As Double = Dist2_3 * (Grade2_3 / 100)
        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
        Elev3 = Elev2 + Delta2_3
        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString
    End Sub
    ''' <summary>
    ''' Holds both end elevations and recomputes the second segment's delta and grade without
    ''' writing the end elevation box. Example: Elev2 100.4, Elev3 102 and distance 40 give delta
    ''' 1.6 and grade 4. A zero distance gives Infinity or NaN.
    ''' </summary>
    Private Sub Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(ByVal Elev2 As Double, ByVal Dist2_3 As Double, ByVal Elev3 As Double)
        Dim Delta2_3 As Double = Elev3 - Elev2
        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
        Dim Grade2_3 As Double = Delta2_3 / Dist2_3 * 100
        Grade2_3Field.Grade = Grade2_3
    End Sub
    Private Sub chkLabelGrade_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLabelGrade.CheckedChanged
        GradeFieldsEnableOrDisable()
    End Sub
    ''' <summary>
    ''' Every label-formatting control is enabled only while grade labelling is checked.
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
    ''' Fills the point group list from the active Civil 3D document each time the form loads,
    ''' leaving out the group named _All Points and sorting the names with ArrayList's default
    ''' comparer. Names are appended to the list, which is not cleared first.
    ''' </summary>
    Private Sub frmGradeTool_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' load a combo box with available point groups
        Dim pointGroups As ArrayList = New ArrayList
        Dim aeccCivilDoc As AeccDocument = CivilEssentials.ceApp.AeccCOMApp.ActiveDocument()
        For Each myPointGroup As AeccPointGroup In aeccCivilDoc.PointGroups
            If myPointGroup.Name() <> "_All Points" Then
                pointGroups.Add(myPointGroup.Name())
            End If

        Next
        pointGroups.Sort()
        For Each newPointGroupString As String In pointGroups
            Dim newPointGroup As String = newPointGroupString
            Me.cboPointGroup.Items.Add(newPointGroup)
        Next
    End Sub
    ''' <summary>
    ''' Toggles the options group and widens or narrows the form by the group's width, keeping the
    ''' button caption in step.
    ''' </summary>
    Private Sub cmdOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOptions.Click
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
