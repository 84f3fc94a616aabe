' Edits a three-point grade layout: the elevations at points 1, 2 and 3, plus the distance, delta
' and grade of the 1-2 and 2-3 segments. The caller fills the form through SetInitialValues from a
' ResultBuffer and reads it back through getInitialValues, whose "ReturnCode" entry names the
' button that hid the form. Typing in any box sets IsDirty. Pressing Enter or leaving the box
' records WhichField and calls RecalcFields, which rebuilds the dependent boxes for the selected
' grade option. GradeClass lets the grade boxes show rounded text while the full value is kept.
' SetInitialValues must run first, because it creates both grade fields.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.UiRoadway
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.Roadway
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Colors
Imports System.Runtime.InteropServices

Public Class frmPlaceBlock
    ''' <summary>
    ''' Keeps the full-precision grade while its text box shows a rounded copy, so reading Grade
    ''' after a set returns the unrounded value until the user types something different into the
    ''' box.
    ''' </summary>
    Private Class GradeClass
        'This is a grade class that is backed with each text field that holds the grade
        'it keep track of which display one is diplayed last and displays the other field
        Private myTextBox As System.Windows.Forms.TextBox
        Private myLabelBox As Label
        Private myLabelBoxb As Label
        Private _Grade As Double
        ''' <summary>
        ''' Holds the text the setter last wrote into the box. The getter compares it with the box's
        ''' current text to tell whether the user has edited the box since then.
        ''' </summary>
        Private _LastDisplayed As String = ""
        ''' <summary>
        ''' Number of decimals shown in the text box, copied once when the object is built.
        ''' </summary>
        Private _SlopeRounding

        Sub New(ByVal txtbox As TextBox, ByVal lblbox As Label, ByVal lblboxb As Label, ByVal SlopeRounding As Integer)
            myTextBox = txtbox
            myLabelBox = lblbox
            myLabelBoxb = lblboxb
            _SlopeRounding = SlopeRounding
        End Sub

        Public Property Grade As Double

            Get
                ' Example: setting 1.23456 with 4 decimals writes "1.2346" to the box, and reading
                ' back returns 1.23456. If the user then types "2", the texts differ and CDbl
                ' gives 2. Text that is not a number makes CDbl raise an exception, so
                ' RecalcFields checks every box with IsNumeric first.
                If _LastDisplayed = myTextBox.Text.Trim.ToUpper Then
                    Return _Grade
                Else
                    Return CDbl(myTextBox.Text)
                End If
            End Get
            Set(ByVal value As Double)
                _Grade = value
                ' The label gets the unrounded value, so the user can still see the digits that
                ' rounding hid in the text box.
                myLabelBox.Text = _Grade.ToString
                myTextBox.Text = Math.Round(_Grade, _SlopeRounding).ToString()
                _LastDisplayed = myTextBox.Text
                ' The two labels appear only when rounding dropped digits. For example, 2.5 at 4
                ' decimals equals its rounded value and hides them, while 2.123456 shows them.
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
        ''' Reports visible when either the text box or the first label is showing.
        ''' </summary>
        Public Property Visible As Boolean
            Get
                If myTextBox.Visible = True Or myLabelBox.Visible = True Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                myTextBox.Visible = value
                ' When the stored grade has no hidden digits, the labels stay hidden even if the
                ' field is being shown. Otherwise they follow the requested visibility.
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
    ''' Command code handed back to the caller as "ReturnCode". It is set by each button just before
    ''' the form hides.
    ''' </summary>
    Private ReturnMethod As String
    ''' <summary>
    ''' Set by every TextChanged handler, including changes the code itself makes, and cleared by
    ''' RecalcFields once it has recomputed.
    ''' </summary>
    Private IsDirty As Boolean
    ''' <summary>
    ''' Name of the text box whose value was last committed. RecalcFields uses it to choose which
    ''' value is the input and which are derived.
    ''' </summary>
    Private WhichField As String
    ''' <summary>
    ''' Total length from point 1 to point 3, taken as the sum of the two distances at load.
    ''' Distance 2-3 is always derived as this total minus distance 1-2.
    ''' </summary>
    Private Original_Distance As Double
    ''' <summary>
    ''' Distance used for segment 1-2 when the 2-3 fields are reopened. CloseFields2_3 refreshes it
    ''' from the box before collapsing.
    ''' </summary>
    Private Default_Distance As Double
    ''' <summary>
    ''' Total 1-3 length read from the buffer. It replaces Original_Distance when a fixed point 2 is
    ''' released in CloseFields2_3.
    ''' </summary>
    Private Distance_1_3 As Double
    ''' <summary>
    ''' Grade used for segment 1-2 when HoldElevation rebuilds the three-point layout from the
    ''' collapsed state.
    ''' </summary>
    Private Default_Grade As Double
    Dim Grade1_2Field As GradeClass
    Dim Grade2_3Field As GradeClass
    ''' <summary>
    ''' When True, the distance 1-2 box is disabled and the options button is hidden whenever the
    ''' 2-3 fields are shown.
    ''' </summary>
    Dim Block_2_Location_fixed As Boolean
    Private SelectedPointGroup As String
    ''' <summary>
    ''' Decimal places used for the elevation and delta boxes. These defaults are replaced in
    ''' SetInitialValues.
    ''' </summary>
    Dim ElevRounding As Integer = 3
    Dim SlopeRounding As Integer = 4
    Dim DistanceRounding As Integer = 3

    ''' <summary>
    ''' Fills every control from the buffer. It reads precisions first, then builds the grade
    ''' fields, then sets options and values, and finally derives the distances the recalculations
    ''' rely on.
    ''' </summary>
    Public Sub SetInitialValues(ByVal MyResBuff As ResultBuffer)
        ReturnMethod = "EXIT"
        SlopeRounding = CEUtil.SlopePrecision
        ' Elevation and distance precision are kept at least one decimal finer than slope
        ' precision. For example, a slope precision of 4 with an elevation precision of 2 gives
        ' max(2, 5) = 5.
        ElevRounding = Math.Max(CEUtil.ElevationPrecision, SlopeRounding + 1)
        DistanceRounding = Math.Max(CEUtil.DistancePrecision, SlopeRounding + 1)
        ' A rounding value present in the buffer replaces the computed one as it stands, without
        ' the minimum applied above.
        ElevRounding = GetResBuffInteger(MyResBuff, "ElevationRounding", ElevRounding)
        SlopeRounding = GetResBuffInteger(MyResBuff, "SlopeRounding", SlopeRounding)
        DistanceRounding = GetResBuffInteger(MyResBuff, "DistanceRounding", DistanceRounding)
        ' The grade fields copy SlopeRounding now, after the buffer's SlopeRounding is read.
        Grade1_2Field = New GradeClass(txtGrade1_2, lblGrade1_2, lblGrade1_2b, SlopeRounding)
        Grade2_3Field = New GradeClass(txtGrade2_3, lblGrade2_3a, lblGrade2_3b, SlopeRounding)
        Block_2_Location_fixed = GetResBuffBoolean(MyResBuff, "GT:Block_2_Location_fixed", False)

        ' The point group name is copied into both the field and the combo text. getInitialValues
        ' reads the combo text back later.
        Dim PtGroupResBuff As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, "SelectedPointGroup")
        If PtGroupResBuff IsNot Nothing Then
            SelectedPointGroup = CType(PtGroupResBuff.AsArray(0).Value, String)
            cboPointGroup.Text = SelectedPointGroup
        End If

        SetControlText(MyResBuff, "GT:Block_1_Elevation", txtElev1, ElevRounding)
        ' A missing grade reads as 0 through GetResBuffReal, which leaves the grade labels hidden.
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
        ' Only the six listed strings select a radio button. Any other text leaves the option
        ' buttons as they were. Checking a button here runs its CheckedChanged handler when the
        ' value changes, which lays out the fields for that option using whatever the boxes hold
        ' at this point.
        Dim GradeStringResBuff As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, "GT:GradeOption")
        If GradeStringResBuff IsNot Nothing Then
            If GradeStringResBuff.AsArray(0).Value <> "" Then
                Select Case CType(GradeStringResBuff.AsArray(0).Value, String)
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

        ' Checking rbDistanceEntity here fires its handler, which sets ReturnMethod to
        ' "PICKREFERENCELINE". The reset to "EXIT" below keeps the load from leaving that request
        ' behind.
        Dim GradeDistResBuff As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, "GT:isPL")
        If GradeDistResBuff IsNot Nothing Then
            If CBool(GradeDistResBuff.AsArray(0).Value) Then
                rbDistanceEntity.Checked = True
                Button6.Enabled = True
            Else
                rbDistanceLinear.Checked = True
            End If
            ReturnMethod = "EXIT"
        End If


        ' In block mode the leader and text size inputs are hidden. Any other value shows them.
        ' When the group is absent, their visibility is left as designed.
        Dim ResBuff As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, "UseBlock")
        If ResBuff IsNot Nothing Then
            If ResBuff.AsArray(0).Value.ToString.ToUpper = "BLOCK" Then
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
        ' Reading the values again after the options and mode settings means the boxes end up with
        ' the buffer's numbers, even where a radio button handler above rewrote them. Leader and
        ' text size now round to DistanceRounding.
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
        ' Applies the label checkbox state to the dependent label options immediately after it is
        ' read.
        GradeFieldsEnableOrDisable()
        SetCheckBox(MyResBuff, "GT:ShowPercent", chkAppendPct)
        SetCheckBox(MyResBuff, "GT:ShowAtSymbol", chkShowAtSymbol)
        SetCheckBox(MyResBuff, "GT:ShowDelta", chkShowDelta)
        SetCheckBox(MyResBuff, "GT:ShowDistance", chkShowDistance)
        ' Both distance boxes hold at least "0" after SetControlText, so CDbl can read them. For
        ' example, 30 and 20 give a total of 50.
        Original_Distance = CDbl(txtDist1_2.Text) + CDbl(txtDist2_3.Text)
        Default_Distance = GetResBuffReal(MyResBuff, "GT:Default_Distance")
        Distance_1_3 = GetResBuffReal(MyResBuff, "GT:Block_1_3_Distance")
        ' A missing or non-positive default distance reads as 0 and falls back to 10.
        If Default_Distance <= 0 Then
            Default_Distance = 10
        End If
        ' A missing default grade reads as 0.
        Default_Grade = GetResBuffReal(MyResBuff, "GT:Default_Grade")

    End Sub
    Public Function GetResBuffReal(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String) As Double
        'Gets the FieldName from the ResultBuffer and if it is a double or real trys to
        'convert it to double notation.  Returns 0 if anything is wrong. 16 bit Integers are converted
        'to double.
        Dim ResBuff As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If ResBuff IsNot Nothing Then
            ' Only the first item of the named group is examined, and it must carry a short
            ' integer, real or text type code.
            If ResBuff.AsArray(0).TypeCode = CType(LispDataType.Int16, Int16) Or ResBuff.AsArray(0).TypeCode = CType(LispDataType.Double, Int16) Then
                If Not IsNumeric(ResBuff.AsArray(0).Value) Then
                    Return 0
                Else
                    Return CDbl(ResBuff.AsArray(0).Value)
                End If
            ElseIf ResBuff.AsArray(0).TypeCode = CType(LispDataType.Text, Int16) Then
                ' Non-empty text goes straight to CDbl, which raises an exception if the text is
                ' not a number. Empty text falls through to 0.
                If ResBuff.AsArray(0).Value <> "" Then Return CDbl(ResBuff.AsArray(0).Value)
            End If
        End If
        Return 0
    End Function
    Public Function GetResBuffInteger(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal DefaultValue As Integer) As Integer
        'Gets the FieldName from the ResultBuffer and if it is a 16 bit integer trys to
        'convert it to integer notation.  Returns the DefaultValue if anything is wrong. 
        Dim ResBuff As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If ResBuff IsNot Nothing Then
            If ResBuff.AsArray(0).TypeCode = CType(LispDataType.Int16, Int16) Then
                If Not IsNumeric(ResBuff.AsArray(0).Value) Then
                    Return DefaultValue
                Else
                    Return CType(ResBuff.AsArray(0).Value, Integer)
                End If
            ElseIf ResBuff.AsArray(0).TypeCode = CType(LispDataType.Text, Int16) Then
                ' Non-empty text is converted with CType, which raises an exception if the text is
                ' not a number. Empty text falls through to the default.
                If ResBuff.AsArray(0).Value <> "" Then Return CType(ResBuff.AsArray(0).Value, Integer)
            End If
        End If
        Return DefaultValue
    End Function
    Public Function GetResBuffBoolean(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal DefaultValue As Boolean) As Boolean
        'Gets the FieldName from the ResultBuffer and returns True for T,
        'False for Nil, otherwise the DefaultValue
        Dim ResBuff As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If ResBuff IsNot Nothing Then
            If ResBuff.AsArray(0).TypeCode = 5021 Then
                Return True
            ElseIf ResBuff.AsArray(0).TypeCode = 5019 Then
                Return False
            End If
        End If
        Return DefaultValue
    End Function
    ''' <summary>
    ''' Writes a buffer value into a text box. Numbers are rounded to RoundPrecision, and text is
    ''' copied unrounded. For example, 12.34567 at 3 places becomes "12.346". Math.Round rounds
    ''' exact halves to the even digit. A missing field leaves the box unchanged, and an empty box
    ''' is then given "0".
    ''' </summary>
    Public Sub SetControlText(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As TextBox, ByVal RoundPrecision As Integer)
        Dim ResBuff As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If ResBuff IsNot Nothing Then
            If ResBuff.AsArray(0).TypeCode = CType(LispDataType.Int16, Int16) Or ResBuff.AsArray(0).TypeCode = CType(LispDataType.Double, Int16) Then
                'If the value is numeric then round it to RoundPrecision decimal places
                Mycontrol.Text = Math.Round(ResBuff.AsArray(0).Value, RoundPrecision).ToString()
            ElseIf ResBuff.AsArray(0).TypeCode = CType(LispDataType.Text, Int16) Then
                'If the value is text then set the text to the value of the resultbuffer
                If ResBuff.AsArray(0).Value <> "" Then Mycontrol.Text = CType(ResBuff.AsArray(0).Value, String)
            End If
        End If
        'Set the default value
        If Mycontrol.Text = "" Then Mycontrol.Text = "0"
    End Sub
    ''' <summary>
    ''' Only an item with the checked type code changes the box. Any other or missing item leaves
    ''' the box in its current state.
    ''' </summary>
    Public Sub SetCheckBox(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As CheckBox)
        Dim ResBuff As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If ResBuff IsNot Nothing Then
            If ResBuff.AsArray(0).TypeCode = 5021 Then
                Mycontrol.Checked = ResBuff.AsArray(0).Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the reply buffer under the same names SetInitialValues reads, so the values survive a
    ''' hide and reshow cycle through the caller. Grades come from the grade fields at full
    ''' precision, and the other boxes come from their text.
    ''' </summary>
    Public Function getInitialValues() As ResultBuffer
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
        Dim GradeOption As String
        ' The option buttons share a group, so at most one of these assignments takes effect.
        If rbHoldGrade.Checked Then GradeOption = "Hold Grade"
        If rbHoldDelta.Checked Then GradeOption = "Hold Delta"
        If rbHoldDistance.Checked Then GradeOption = "Hold Distance"
        If rbInterpolate.Checked Then GradeOption = "Interpolate"
        If rbNoBreak.Checked Then GradeOption = "No Break"
        If rbHoldElevation.Checked Then GradeOption = "Hold Elevation"
        ceResultBuffer.AddStringToResult(MyResBuff, "GT:GradeOption", GradeOption)
        If rbDistanceEntity.Checked Then
            ceResultBuffer.AddBooleanToResult(MyResBuff, "GT:isPL", True)
        Else
            ceResultBuffer.AddBooleanToResult(MyResBuff, "GT:isPL", False)
        End If

        ' Tells the caller which button hid the form and so what it must do before showing the
        ' form again.
        ceResultBuffer.AddStringToResult(MyResBuff, "ReturnCode", ReturnMethod)
        ceResultBuffer.AddBooleanToResult(MyResBuff, "GT:Block_2_Location_fixed", Block_2_Location_fixed)
        ' The typed or selected combo text is stored, so a name that is not in the list is passed
        ' on as it stands.
        SelectedPointGroup = cboPointGroup.Text
        ceResultBuffer.AddStringToResult(MyResBuff, "SelectedPointGroup", SelectedPointGroup)
        Return MyResBuff
    End Function
    ''' <summary>
    ''' CDbl raises an exception if the box does not hold a number.
    ''' </summary>
    Public Sub GetControlText(ByRef MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As TextBox)
        ceResultBuffer.AddDecimalToResult(MyResBuff, FieldName, CDbl(Mycontrol.Text))
    End Sub
    Public Sub GetCheckBox(ByRef MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As CheckBox)
        ceResultBuffer.AddBooleanToResult(MyResBuff, FieldName, CBool(Mycontrol.Checked))
    End Sub

    ''' <summary>
    ''' Each command button records its code and hides rather than closes the form, so the form
    ''' object and its values stay available for getInitialValues.
    ''' </summary>
    Private Sub cmdUpdate_Click(sender As Object, e As EventArgs) Handles cmdUpdate.Click
        ReturnMethod = "UPDATEBLOCKS"
        Me.Hide()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        ReturnMethod = "EXIT"
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Asks the caller to pick point 1 in the drawing. cmdPick2 and cmdPick3 do the same for the
    ''' other points.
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

    ''' <summary>
    ''' Asks the caller to pick a reference entity for measuring distance. This button is enabled
    ''' only when isPL was True at load.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ReturnMethod = "PICKREFERENCELINE"
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Choosing entity distance hides the form at once with a pick request. This also happens when
    ''' SetInitialValues checks the button, which then resets the code.
    ''' </summary>
    Private Sub rbDistanceEntity_CheckedChanged(sender As Object, e As EventArgs) Handles rbDistanceEntity.CheckedChanged
        If rbDistanceEntity.Checked Then
            ReturnMethod = "PICKREFERENCELINE"
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Choosing linear distance hides the form at once so the caller can drop the reference entity.
    ''' </summary>
    Private Sub rbDistanceLinear_CheckedChanged(sender As Object, e As EventArgs) Handles rbDistanceLinear.CheckedChanged
        If rbDistanceLinear.Checked Then
            ReturnMethod = "REMOVEREFERENCELINE"
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' The two-point modes are switched to Hold Distance first. That runs HoldElevation and reopens
    ''' the 2-3 fields before the form hides with the grades request.
    ''' </summary>
    Private Sub cmdGrades_Click(sender As Object, e As EventArgs) Handles cmdGrades.Click
        If rbHoldGrade.Checked Or rbNoBreak.Checked Or rbHoldDelta.Checked Then rbHoldDistance.Checked = True
        ReturnMethod = "GRADES"
        Me.Hide()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim db As Database = ceDatabase.GetCurDwg
        Try
            ' FindFile searches the host's support paths for the help file. Any exception from the
            ' lookup or from ShowHelp is caught, and the form stays as it was.
            Dim HelpFilePath As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, HelpFilePath, "grade-tool.htm")

        Catch ex As System.Exception

        End Try

    End Sub

    Private Sub cmdReset_Click(sender As Object, e As EventArgs) Handles cmdReset.Click
        ReturnMethod = "RESET"
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Collapses to two points only while the 2-3 fields are showing, so selecting a two-point mode
    ''' again does not repeat the collapse.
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
    ''' Hold Distance and Hold Elevation share the same layout step.
    ''' </summary>
    Private Sub rbHoldDistance_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldDistance.CheckedChanged
        If rbHoldDistance.Checked = True Then HoldElevation()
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
        If rbInterpolate.Checked = True Then Interpolate()
    End Sub

    ''' <summary>
    ''' Reopens the 2-3 fields and puts point 2 on the straight line from point 1 to point 3, giving
    ''' both segments one grade. Every box is read before the elevation 3 box is overwritten, so the
    ''' locals hold the prior state.
    ''' </summary>
    Private Sub Interpolate()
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
        txtElev3.Text = txtElev2.Text
        txtDist2_3.Enabled = False
        ' A fixed point 2 keeps its distance locked and hides the options button. Otherwise the
        ' distance 1-2 box stays editable.
        If Block_2_Location_fixed = True Then
            txtDist1_2.Enabled = False
            cmdOptions.Visible = False
        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True
        End If
        txtGrade2_3.Enabled = False

        ' A distance 1-2 equal to the whole length is the collapsed two-point state left by
        ' CloseFields2_3. Point 2 is then placed at Default_Distance from point 1.
        If Dist1_2 = Original_Distance Then
            Dist1_2 = Default_Distance

        End If

        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString()
        Dist2_3 = Original_Distance - Dist1_2
        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString()
        ' A zero elevation 3 means the 2-3 fields were cleared, and the end elevation is sitting
        ' in the elevation 2 box.
        If Elev3 = 0 Then Elev3 = Elev2
        ' Example: with Elev1 100, end elevation 101, length 50 and Default_Distance 10, the grade
        ' is 2. That gives delta 1-2 of 0.2, Elev2 100.2, distance 2-3 of 40, delta 2-3 of 0.8 and
        ' Elev3 101. The grade is rounded before the deltas are computed, so the shown grade and
        ' deltas agree.
        Grade1_2 = Math.Round(((Elev3 - Elev1) / Original_Distance) * 100, SlopeRounding)
        Grade2_3 = Grade1_2
        Grade1_2Field.Grade = Grade1_2
        Grade2_3Field.Grade = Grade2_3
        Delta1_2 = Dist1_2 * (Grade1_2 / 100) 'Grade input is in percent so divide by 100
        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString()
        Elev2 = Elev1 + Delta1_2
        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString()
        Delta2_3 = Dist2_3 * (Grade2_3 / 100) 'Grade input is in percent so divide by 100
        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString()
        Elev3 = Elev2 + Delta2_3
        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString()

    End Sub

    ''' <summary>
    ''' Reopens the 2-3 fields with grade 2-3 editable. The values are rebuilt only from the
    ''' collapsed state (elevation 3 equal to 0), and otherwise they are left as shown.
    ''' </summary>
    Private Sub HoldElevation()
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
        If Block_2_Location_fixed = True Then
            txtDist1_2.Enabled = False

            cmdOptions.Visible = False
        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True
        End If
        txtGrade2_3.Enabled = True

        ' In the collapsed state the end elevation is in the elevation 2 box. It is kept in
        ' BackupElev2 while point 2 is placed at Default_Distance and Default_Grade, and segment
        ' 2-3 takes the rest of the rise.
        If Elev3 = 0 Then
            Dim BackupElev2 = Elev2
            txtElev3.Text = txtElev2.Text
            Dist1_2 = Default_Distance
            txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding)
            Grade1_2 = Default_Grade
            Grade1_2Field.Grade = Grade1_2
            Delta1_2 = Dist1_2 * (Grade1_2 / 100) 'Grade input is in percent so divide by 100
            txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString()
            Elev2 = Elev1 + Delta1_2
            txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString()
            Dist2_3 = Original_Distance - Dist1_2
            txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString()
            ' Example: Elev1 100, end elevation 101, length 50, default distance 10 and default
            ' grade 1 give Elev2 100.1. That leaves distance 2-3 of 40, delta 0.9 and grade 2-3 of
            ' 2.25. If the default distance equals the whole length, the division here is by 0 and
            ' gives Infinity or NaN.
            Delta2_3 = BackupElev2 - Elev2
            txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString()
            Grade2_3 = (Delta2_3 / Dist2_3) * 100
            Grade2_3Field.Grade = Grade2_3
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Collapses to two points. It first saves the current distance and grade 1-2 as defaults for a
    ''' later HoldElevation, then makes point 2 take point 3's elevation over the whole length.
    ''' </summary>
    Private Sub CloseFields2_3()
        Default_Distance = txtDist1_2.Text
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

        ' Releasing a fixed point 2 switches the total length to the buffer's 1-3 distance, and
        ' the distance box is then filled with that length.
        If Block_2_Location_fixed = True Then
            Block_2_Location_fixed = False 'We are not going to fix distance 1_2
            Original_Distance = Distance_1_3
        End If

        txtElev2.Text = txtElev3.Text
        Dist1_2 = Original_Distance
        Delta1_2 = Elev3 - Elev1
        ' Example: Elev1 100, Elev3 101 and length 50 give delta 1, grade 2, and an elevation 2
        ' box showing 101.
        Grade1_2 = Delta1_2 / Dist1_2 * 100
        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString()
        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString()
        Grade1_2Field.Grade = Grade1_2

        ' Zeros mark the collapsed state. Interpolate and HoldElevation recognise it by elevation
        ' 3 being 0.
        txtDist2_3.Text = 0
        txtDelta2_3.Text = 0
        Grade2_3Field.Grade = 0
        txtElev3.Text = 0
        txtDist2_3.Visible = False
        lblDist2_3.Visible = False
        txtDelta2_3.Visible = False
        lblDelta2_3.Visible = False
        Grade2_3Field.Visible = False
        txtElev3.Visible = False
        lblElev3.Visible = False
        cmdPick3.Visible = False
        ' Distance 1-2 now spans the whole length, so it is not editable in the two-point layout.
        txtDist1_2.Enabled = False

        cmdOptions.Visible = False
    End Sub

    ''' <summary>
    ''' The TextChanged handlers only mark the form dirty. Writes made by RecalcFields also fire
    ''' them, which is why RecalcFields clears the flag again at its end.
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
    ''' Enter commits the box without leaving it, and SuppressKeyPress keeps the key from reaching
    ''' the box. When focus later leaves, LostFocus calls RecalcFields again, but nothing runs
    ''' unless the text changed in between.
    ''' </summary>
    Private Sub txtElev1_KeyDown(sender As Object, e As KeyEventArgs) Handles txtElev1.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtElev1"
            RecalcFields()
        End If

    End Sub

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
    ''' Recomputes the dependent boxes from the one named in WhichField, using rules set by the
    ''' selected grade option. Every value is read from the boxes, and grades come from the grade
    ''' fields so unrounded values are used where the user has not typed.
    ''' </summary>
    Private Sub RecalcFields()

        If IsDirty = True Then
            ' Nothing is recalculated while any box holds text that is not a number.
            If Not (IsNumeric(txtElev1.Text) AndAlso IsNumeric(txtElev2.Text) AndAlso IsNumeric(txtElev3.Text) _
                AndAlso IsNumeric(txtDist1_2.Text) AndAlso IsNumeric(txtDelta1_2.Text) _
                AndAlso IsNumeric(txtDist2_3.Text) AndAlso IsNumeric(txtDelta2_3.Text) _
                AndAlso IsNumeric(txtGrade1_2.Text) AndAlso IsNumeric(txtGrade2_3.Text)) Then Exit Sub
            ' The flag is cleared before any box is written, but those writes set it again through
            ' TextChanged, so it is cleared a second time at the end.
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

            Grade1_2 = Grade1_2Field.Grade
            Grade2_3 = Grade2_3Field.Grade

            ' Two-point modes work only on segment 1-2. For example, entering grade 2 with
            ' distance 50 and Elev1 100 gives delta 1 and Elev2 101.
            If rbHoldGrade.Checked = True Or rbNoBreak.Checked = True Or rbHoldDelta.Checked = True Then
                Select Case WhichField
                    Case "txtElev1"
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString()
                    Case "txtDist1_2"
                        MsgBox("Changed Dist 1 to 2 on no break, hold grade, hold delta ")
                    Case "txtDelta1_2"
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString()
                        ' A distance of 0 makes this Double division give Infinity or NaN rather
                        ' than raise an exception.
                        Grade1_2 = (Delta1_2 / Dist1_2) * 100
                        Grade1_2Field.Grade = Grade1_2
                    Case "txtGrade1_2"
                        Grade1_2 = CDbl(txtGrade1_2.Text)
                        Grade1_2Field.Grade = Grade1_2
                        Delta1_2 = (Grade1_2 / 100) * Dist1_2 'Grde is entered in percent so divide by 100
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString()
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString()
                    Case "txtElev2"
                        Delta1_2 = Elev2 - Elev1
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString()
                        Grade1_2 = Delta1_2 / Dist1_2 * 100
                        Grade1_2Field.Grade = Grade1_2
                End Select
            End If


            ' Three-point modes change segment 1-2 from the edited value and then rebuild segment
            ' 2-3 so that elevation 3 stays where it is, unless the edit is on the 2-3 side.
            If rbHoldDistance.Checked = True Or rbHoldElevation.Checked = True Then
                Select Case WhichField
                    Case "txtElev1"
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString()
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case "txtDist1_2"
                        ' Example: Elev1 100, grade 2, distance 20, total 50 and Elev3 101 give
                        ' delta 0.4 and Elev2 100.4. Distance 2-3 becomes 30 and its delta 0.6, so
                        ' grade 2-3 is 2.
                        Delta1_2 = Dist1_2 * (Grade1_2 / 100) 'Read text if grade is in percent then devide by 100 to get decimal
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString()
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString()
                        Dist2_3 = Original_Distance - Dist1_2
                        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString()
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case "txtDelta1_2"
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString()
                        Grade1_2 = (Delta1_2 / Dist1_2) * 100
                        Grade1_2Field.Grade = Grade1_2
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case "txtGrade1_2"
                        Grade1_2 = CDbl(txtGrade1_2.Text)
                        Grade1_2Field.Grade = Grade1_2
                        Delta1_2 = (Grade1_2 / 100) * Dist1_2 'Grade is entered in percent so devide by 100
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString()
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString()
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case "txtElev2"
                        Delta1_2 = Elev2 - Elev1
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString()
                        Grade1_2 = Delta1_2 / Dist1_2 * 100
                        Grade1_2Field.Grade = Grade1_2
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case "txtDist2_3"
                        MsgBox("Distance 2 3 changed")
                    ' Editing a 2-3 value moves elevation 3 and leaves segment 1-2 alone.
                    Case "txtDelta2_3"
                        Grade2_3 = (Delta2_3 / Dist2_3) * 100
                        Elev3 = Elev2 + Delta2_3
                        Grade2_3Field.Grade = Grade2_3
                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString()
                    Case "txtGrade2_3"
                        Grade2_3 = CDbl(txtGrade2_3.Text)
                        Grade2_3Field.Grade = Grade2_3
                        Delta2_3 = Dist2_3 * (Grade2_3 / 100) 'Grade is entered in percent so divide by 100 to get decimal
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString()
                        Elev3 = Elev2 + Delta2_3
                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString()
                    Case "txtElev3"
                        Delta2_3 = Elev3 - Elev2
                        Grade2_3 = Delta2_3 / Dist2_3 * 100
                        Grade2_3Field.Grade = Grade2_3
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString()
                End Select
            End If


            ' In Interpolate mode the straight grade from point 1 to point 3 is taken from the
            ' values before this edit, and each case decides which end stays fixed.
            If rbInterpolate.Checked = True Then

                Dim Grade1_2NWa As Double = Math.Round(((Elev3 - Elev1) / Original_Distance) * 100, SlopeRounding)

                Select Case WhichField
                    ' Both grades follow the straight line from the new Elev1 to the old Elev3.
                    ' Example: Elev1 99.5, Elev3 101 and length 50 give grade 3. With distance 1-2
                    ' of 10 that is Elev2 99.8, then delta 2-3 of 1.2 returns Elev3 to 101.
                    Case "txtElev1"
                        Grade1_2 = Grade1_2NWa
                        Grade2_3 = Grade1_2NWa
                        Grade1_2Field.Grade = Grade1_2
                        Grade2_3Field.Grade = Grade2_3
                        Delta1_2 = Grade1_2 / 100 * Dist1_2
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString()
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString()
                        Delta2_3 = Dist2_3 * (Grade2_3 / 100)
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString()
                        Elev3 = Elev2 + Delta2_3
                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString()
                    Case "txtDist1_2"
                        Delta1_2 = Dist1_2 * (Grade1_2 / 100)
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString()
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString()
                        Dist2_3 = Original_Distance - Dist1_2
                        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString()
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    ' Grade 1-2 is held and distance 1-2 moves instead. Example: delta 0.4 at
                    ' grade 2 gives distance 20, and with length 50 distance 2-3 becomes 30. A
                    ' grade of 0 makes the distance Infinity or NaN.
                    Case "txtDelta1_2"
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString()

                        Dist1_2 = Delta1_2 / (Grade1_2 / 100)
                        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString()
                        Dist2_3 = Original_Distance - Dist1_2
                        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString()
                        Delta2_3 = Elev3 - Elev2
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString()
                        Grade2_3 = Delta2_3 / Dist2_3 * 100
                        Grade2_3Field.Grade = Grade2_3

                    ' One grade is applied to both segments from a fixed point 1, so elevation 3
                    ' moves.
                    Case "txtGrade1_2"
                        Grade1_2 = CDbl(txtGrade1_2.Text)
                        Grade1_2Field.Grade = Grade1_2
                        Delta1_2 = (Grade1_2 / 100) * Dist1_2 'Grade is entered in percent so devide by 100
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString()
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString()
                        Grade2_3 = Grade1_2
                        Grade2_3Field.Grade = Grade2_3
                        Delta2_3 = (Grade2_3 / 100) * Dist2_3
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString()
                        Elev3 = Elev2 + Delta2_3
                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString()

                    Case "txtElev2"
                        Delta1_2 = Elev2 - Elev1
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString()
                        Dist1_2 = Delta1_2 / (Grade1_2 / 100) 'Adjust distance 1_2
                        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString()
                        Dist2_3 = Original_Distance - Dist1_2
                        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString()
                        Delta2_3 = Elev3 - Elev2
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString()
                    Case "txtDist2_3"
                        MsgBox("Distance 2 3 changed")

                    ' Elevation 3 stays fixed and the edit works backwards. Example: Elev3 101,
                    ' delta 0.6 and grade 2-3 of 2 give Elev2 100.4 and distance 30. That leaves
                    ' distance 1-2 of 20 out of 50, delta 0.4 and Elev1 100.
                    Case "txtDelta2_3"
                        Elev2 = Elev3 - Delta2_3
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString()
                        Dist2_3 = Delta2_3 / (Grade2_3 / 100)
                        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString()
                        Dist1_2 = Original_Distance - Dist2_3
                        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString()
                        Delta1_2 = (Grade1_2 / 100) * Dist1_2
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString()
                        Elev1 = Elev2 - Delta1_2
                        txtElev1.Text = Math.Round(Elev1, ElevRounding).ToString()

                    Case "txtGrade2_3"
                        MsgBox("Grade 2 3 changed")

                    ' Both grades follow the straight line from the old Elev1 to the new Elev3,
                    ' then elevations 2 and 1 are rebuilt backwards from point 3 using the current
                    ' distances.
                    Case "txtElev3"
                        Grade1_2 = Grade1_2NWa
                        Grade2_3 = Grade1_2NWa
                        Grade1_2Field.Grade = Grade1_2
                        Grade2_3Field.Grade = Grade2_3
                        Delta2_3 = (Grade2_3 / 100) * Dist2_3
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString()
                        Elev2 = Elev3 - Delta2_3
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString()

                        Delta1_2 = Dist1_2 * (Grade1_2 / 100)
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString()
                        Elev1 = Elev2 - Delta1_2
                        txtElev1.Text = Math.Round(Elev1, ElevRounding).ToString()
                End Select

            End If

            IsDirty = False
        End If

    End Sub
    ''' <summary>
    ''' Writes the delta 2-3 and elevation 3 boxes from grade times distance. The Elev3 parameter is
    ''' only changed locally, so the caller sees only the box updates.
    ''' </summary>
    Private Sub Recalc_Elev3_using_Elev2_and_Grade_2_3(ByVal Elev2 As Double, ByVal Grade2_3 As Double, ByVal Dist2_3 As Double, ByVal Elev3 As Double)
        Dim Delta2_3 As Double = Dist2_3 * (Grade2_3 / 100) 'Grade input is entered in percent so divide by 100 to get decimal
        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
        Elev3 = Elev2 + Delta2_3

        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString()

    End Sub
    ''' <summary>
    ''' Derives segment 2-3 from two fixed elevations. For example, 100.4 to 101 over 30 gives delta
    ''' 0.6 and grade 2. A distance of 0 gives Infinity or NaN.
    ''' </summary>
    Private Sub Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(ByVal Elev2 As Double, ByVal Dist2_3 As Double, ByVal Elev3 As Double)
        Dim Delta2_3 As Double = Elev3 - Elev2
        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
        Dim Grade2_3 As Double = Delta2_3 / Dist2_3 * 100

        Grade2_3Field.Grade = Grade2_3
    End Sub

    Private Sub chkLabelGrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkLabelGrade.CheckedChanged
        GradeFieldsEnableOrDisable()
    End Sub

    ''' <summary>
    ''' The label appearance options are editable only while grade labelling is turned on.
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
    ''' Fills the point group list from the active Civil 3D document, leaving out "_All Points".
    ''' Names are sorted before being added, so the list appears in alphabetical order. The combo
    ''' text set by SetInitialValues does not depend on this list.
    ''' </summary>
    Private Sub frmPlaceBlock_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim SortedList As New ArrayList 'This will hold the sorted list of point group names
        'get a list of point groups from the active document
        Dim myDocument As AeccDocument = CType(ceApp.AeccCOMApp.ActiveDocument, AeccDocument)
        For Each pntgrp As AeccPointGroup In myDocument.PointGroups 'loop through point groups
            If pntgrp.Name <> "_All Points" Then SortedList.Add(pntgrp.Name)
        Next
        SortedList.Sort()
        For Each pntGrpname As String In SortedList
            cboPointGroup.Items.Add(pntGrpname)
        Next

    End Sub

    ''' <summary>
    ''' Shows or hides the options panel and changes the form width by the panel's width, so two
    ''' clicks return the form to its starting size.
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
