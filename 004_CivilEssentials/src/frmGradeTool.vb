' Runs a three-point grade calculator dialog: point 1, a 1→2 segment (distance, elevation delta,
' percent grade), point 2, a 2→3 segment and point 3, kept consistent as any one box is edited.
' SetInitialValues fills the controls from a LISP ResultBuffer. Buttons record a code in
' ReturnMethod and hide the form, and getInitialValues packs the controls and that code back into
' a ResultBuffer. Edits set IsDirty, and RecalcFields, run on Enter or lost focus, recomputes the
' dependent boxes by the checked grade option. Option Compare Text makes string comparisons here
' case-insensitive.
Option Compare Text

Imports System.Collections
Imports System.Data.Common
Imports System.Data.Common.DbConnectionStringBuilder
Imports System.Data.DataRow
Imports System.Data.DataSet
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.SqlClient.SqlConnectionStringBuilder
Imports System.Data.SqlTypes
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.RectangleF
Imports System.Drawing.Region
Imports System.Reflection.Assembly
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Windows.Forms.ListBox
Imports System.Windows.Forms.ListView
Imports System.Windows.Forms.TreeNodeCollection
Imports System.Windows.Forms.Form
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.ObjectId
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Microsoft.Office.Interop

Public Class frmGradeTool

    ''' <summary>
    ''' Code handed back as the ReturnCode entry of getInitialValues: EXIT, PICK1, PICK2, PICK3,
    ''' PICKREFERENCELINE, REMOVEREFERENCELINE or GRADES, each set just before the form hides.
    ''' </summary>
    Dim ReturnMethod As String
    ''' <summary>
    ''' Set by the TextChanged handlers of the nine calculation boxes, including for text the code
    ''' itself writes; RecalcFields does nothing unless it is True.
    ''' </summary>
    Dim IsDirty As Boolean
    ''' <summary>
    ''' Name of the box last edited, stored by the KeyDown and LostFocus handlers; RecalcFields
    ''' picks its formulas by this string.
    ''' </summary>
    Dim WhichField As String
    ''' <summary>
    ''' Total length from point 1 to point 3. It starts as the sum of the two loaded distances and
    ''' is split between the segments, so Dist2_3 = Original_Distance − Dist1_2; CloseFields2_3
    ''' replaces it with Distance_1_3 when point 2 was fixed.
    ''' </summary>
    Dim Original_Distance As Double
    ''' <summary>
    ''' Distance from point 1 at which a reopened second segment puts point 2; CloseFields2_3 saves
    ''' the current Dist1_2 here before merging, so reopening restores the earlier break.
    ''' </summary>
    Dim Default_Distance As Double
    ''' <summary>
    ''' 1→3 distance supplied in the ResultBuffer; read only when CloseFields2_3 releases a fixed
    ''' point 2.
    ''' </summary>
    Dim Distance_1_3 As Double
    ''' <summary>
    ''' Grade that HoldElevation gives the 1→2 segment when it rebuilds a merged segment; refreshed
    ''' by CloseFields2_3.
    ''' </summary>
    Dim Default_Grade As Double
    ''' <summary>
    ''' Each pairs a grade text box with its two labels; both are built in SetInitialValues, so that
    ''' call must come before anything reads or sets a grade.
    ''' </summary>
    Dim Grade1_2Field As GradeClass
    Dim Grade2_3Field As GradeClass
    ''' <summary>
    ''' When True, point 2's position is fixed: the Dist1_2 box is disabled and the options button
    ''' hidden whenever the second segment is shown.
    ''' </summary>
    Dim Block_2_Location_fixed As Boolean
    Dim SelectedPointGroup As String
    ''' <summary>
    ''' Decimal places for elevations and deltas, slopes and distances; SetInitialValues replaces
    ''' these starting values.
    ''' </summary>
    Dim ElevRounding As Int32 = 3
    Dim SlopeRounding As Int32 = 4
    Dim DistanceRounding As Int32 = 3

    ''' <summary>
    ''' Loads the controls from the ResultBuffer by keys such as GT:Block_1_Elevation. A missing key
    ''' leaves a control as it is, except that a text box left empty becomes "0". It also sets
    ''' Original_Distance and the defaults that the merge and reopen steps depend on.
    ''' </summary>
    Public Sub SetInitialValues(ByVal MyResBuff As ResultBuffer)

        ' Start with EXIT so ReturnCode holds a defined value before any button sets one.
        ReturnMethod = "EXIT"
        SlopeRounding = ceUtil.SlopePrecision
        ' Elevation and distance rounding keep at least one more place than slopes: with slope
        ' precision 2 and elevation precision 2, ElevRounding is 3.
        ElevRounding = Math.Max(ceUtil.ElevationPrecision, (SlopeRounding + 1))
        DistanceRounding = Math.Max(ceUtil.DistancePrecision, (SlopeRounding + 1))

        ' Values given in the ResultBuffer replace the computed ones as they are, without the
        ' one-extra-place floor; absent keys keep them.
        ElevRounding = GetResBuffInteger(MyResBuff, "ElevationRounding", ElevRounding)
        SlopeRounding = GetResBuffInteger(MyResBuff, "SlopeRounding", SlopeRounding)

        DistanceRounding = GetResBuffInteger(MyResBuff, "DistanceRounding", DistanceRounding)
        ' These are built after the caller's SlopeRounding is read, so grade display keeps it.
        Grade1_2Field = New GradeClass(txtGrade1_2, lblGrade1_2, lblGrade1_2b, SlopeRounding)
        Grade2_3Field = New GradeClass(txtGrade2_3, lblGrade2_3a, lblGrade2_3b, SlopeRounding)
        ' Without a T or nil entry point 2 is treated as movable.
        Block_2_Location_fixed = GetResBuffBoolean(MyResBuff, "GT:Block_2_Location_fixed", False)

        Dim PntGrpRb As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, "SelectedPointGroup")
        If Not PntGrpRb Is Nothing Then
            ' Only the first value of the group is used as the point group name.
            SelectedPointGroup = PntGrpRb.AsArray(0).Value
            cboPointGroup.Text = SelectedPointGroup
        End If

        SetControlText(MyResBuff, "GT:Block_1_Elevation", txtElev1, ElevRounding)
        ' A missing grade reads as 0, which the grade field shows with its extra labels hidden.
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

        ' An empty option string, one that matches no case, or a missing entry leaves the
        ' designer's checked radio button. Checking a button here raises its CheckedChanged
        ' handler, which runs with the boxes as loaded so far and may merge or reopen the second
        ' segment; the second pass below reloads the boxes afterwards.
        Dim GradeResBuff As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, "GT:GradeOption")
        Dim GradeStr As String
        If Not GradeResBuff Is Nothing Then

            ' Grade options
            If GradeResBuff.AsArray(0).Value <> "" Then

                GradeStr = CStr(GradeResBuff.AsArray(0).Value)

                Select Case GradeStr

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

        ' Distance Option
        GradeResBuff = ceResultBuffer.GetGroup(MyResBuff, "GT:isPL")
        If Not GradeResBuff Is Nothing Then
            ' Checking rbDistanceEntity here raises rbDistanceEntity_CheckedChanged, which sets
            ' ReturnMethod to PICKREFERENCELINE and hides the form; ReturnMethod is set back to
            ' EXIT below. Setting rbDistanceLinear raises nothing when it is already checked, as
            ' it is in the designer.
            If GradeResBuff.AsArray(0).Value Then
                rbDistanceEntity.Checked = True
                ' Button6 asks for a reference line again; this is where it gets enabled.
                Button6.Enabled = True
            Else
                rbDistanceLinear.Checked = True
            End If
        End If
        ReturnMethod = "EXIT"

        GradeResBuff = ceResultBuffer.GetGroup(MyResBuff, "UseBlock")
        If Not GradeResBuff Is Nothing Then
            ' BLOCK in any letter case hides the leader and text-size inputs. Any other value
            ' shows them, and an absent entry leaves the designer visibility.
            If GradeResBuff.AsArray(0).Value.ToString.ToUpper = "BLOCK" Then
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

        ' The same keys are read again after the option, distance and UseBlock handling, so these
        ' are the values left in the boxes; leader length, leader arrow and text size now round to
        ' DistanceRounding rather than 3.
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

        ' Called directly because chkLabelGrade's CheckedChanged fires only when the loaded value
        ' differs from the current one, and the dependent options must match either way.
        Call GradeFieldsEnableOrDisable()

        SetCheckBox(MyResBuff, "GT:ShowPercent", chkAppendPct)
        SetCheckBox(MyResBuff, "GT:ShowAtSymbol", chkShowAtSymbol)
        SetCheckBox(MyResBuff, "GT:ShowDelta", chkShowDelta)
        SetCheckBox(MyResBuff, "GT:ShowDistance", chkShowDistance)

        ' Sum of the boxes just loaded, e.g. 20 and 30 give 50. CDbl throws if either box holds
        ' text from a Text entry that is not a number.
        Original_Distance = CDbl(txtDist1_2.Text) + CDbl(txtDist2_3.Text)
        Default_Distance = GetResBuffReal(MyResBuff, "GT:Default_Distance")
        Distance_1_3 = GetResBuffReal(MyResBuff, "GT:Block_1_3_Distance")
        ' A missing or non-positive default break distance becomes 10.
        If Default_Distance <= 0 Then
            Default_Distance = 10
        End If
        Default_Grade = GetResBuffReal(MyResBuff, "GT:Default_Grade")

    End Sub

    ''' <summary>
    ''' Reads the first value of FieldName's group. Int16 or Double values are returned as they are
    ''' and non-empty text is converted to Double. Any other type, empty text or a missing group
    ''' gives 0.
    ''' </summary>
    Public Function GetResBuffReal(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String) As Double
        ' returns 0 if not found or not a number

        Dim RbGoup As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If Not RbGoup Is Nothing Then
            If RbGoup.AsArray(0).TypeCode = LispDataType.Int16 Or RbGoup.AsArray(0).TypeCode = LispDataType.Double Then
                If Not IsNumeric(RbGoup.AsArray(0).Value) Then
                    GetResBuffReal = 0
                    Exit Function
                Else
                    GetResBuffReal = RbGoup.AsArray(0).Value
                    Exit Function
                End If
            ElseIf RbGoup.AsArray(0).TypeCode = LispDataType.Text Then
                If RbGoup.AsArray(0).Value <> "" Then
                    GetResBuffReal = RbGoup.AsArray(0).Value
                    Exit Function
                End If
            End If

        End If
        GetResBuffReal = 0

    End Function

    ''' <summary>
    ''' Same lookup as GetResBuffReal, but only Int16 values and non-empty text are read; a Double
    ''' entry, like a missing group, yields DefaultValue.
    ''' </summary>
    Public Function GetResBuffInteger(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal DefaultValue As Integer) As Integer
        ' returns DefaultValue if not found or not a number

        Dim RbGoup As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If Not RbGoup Is Nothing Then
            If RbGoup.AsArray(0).TypeCode = LispDataType.Int16 Then
                If Not IsNumeric(RbGoup.AsArray(0).Value) Then
                    GetResBuffInteger = DefaultValue
                    Exit Function
                Else
                    GetResBuffInteger = RbGoup.AsArray(0).Value
                    Exit Function
                End If
            ElseIf RbGoup.AsArray(0).TypeCode = LispDataType.Text Then
                If RbGoup.AsArray(0).Value <> "" Then
                    GetResBuffInteger = RbGoup.AsArray(0).Value
                    Exit Function
                End If
            End If

        End If
        GetResBuffInteger = DefaultValue

    End Function

    ''' <summary>
    ''' Only a T atom or nil decides the result; any other type, or no group, returns DefaultValue.
    ''' </summary>
    Public Function GetResBuffBoolean(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal DefaultValue As Boolean) As Boolean
        ' returns DefaultValue if not found or not T / nil

        Dim RbGoup As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If Not RbGoup Is Nothing Then
            If RbGoup.AsArray(0).TypeCode = LispDataType.T_atom Then
                GetResBuffBoolean = True
                Exit Function
            ElseIf RbGoup.AsArray(0).TypeCode = LispDataType.Nil Then
                GetResBuffBoolean = False
                Exit Function
            End If
        End If

        GetResBuffBoolean = DefaultValue

    End Function

    ''' <summary>
    ''' Numbers are rounded to RoundPrecision places, e.g. 101.23456 at 3 becomes 101.235. Non-empty
    ''' text is copied unrounded, and anything else keeps the current text. A box left empty gets
    ''' "0", so later CDbl reads of it succeed.
    ''' </summary>
    Public Sub SetControlText(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As TextBox, ByVal RoundPrecision As Integer)

        Dim RbGoup As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If Not RbGoup Is Nothing Then
            If RbGoup.AsArray(0).TypeCode = LispDataType.Int16 Or RbGoup.AsArray(0).TypeCode = LispDataType.Double Then
                Mycontrol.Text = Math.Round(RbGoup.AsArray(0).Value, RoundPrecision).ToString
            End If

            If RbGoup.AsArray(0).TypeCode = LispDataType.Text Then
                If RbGoup.AsArray(0).Value <> "" Then
                    Mycontrol.Text = RbGoup.AsArray(0).Value
                End If
            End If

        End If
        If Mycontrol.Text = "" Then Mycontrol.Text = "0"

    End Sub

    ''' <summary>
    ''' Only a T atom changes the box; nil or a missing entry leaves its current state, so this call
    ''' cannot clear a checked box.
    ''' </summary>
    Public Sub SetCheckBox(ByVal MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As CheckBox)

        Dim RbGoup As ResultBuffer = ceResultBuffer.GetGroup(MyResBuff, FieldName)
        If Not RbGoup Is Nothing Then
            If RbGoup.AsArray(0).TypeCode = LispDataType.T_atom Then
                Mycontrol.Checked = CBool(RbGoup.AsArray(0).Value)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the outgoing ResultBuffer from the controls under the keys SetInitialValues reads,
    ''' plus ReturnCode and the point group. Text boxes pass through GetControlText, which throws on
    ''' non-numeric text, so cmdClose_Click checks them first. Grades come from the grade fields,
    ''' which keep full precision unless the box was retyped.
    ''' </summary>
    Public Function getInitialValues() As ResultBuffer
        getInitialValues = New ResultBuffer

        GetControlText(getInitialValues, "GT:Block_1_Elevation", txtElev1)
        ceResultBuffer.AddDecimalToResult(getInitialValues, "GT:Block_1_2_Grade", CDec(Grade1_2Field.Grade))
        GetControlText(getInitialValues, "GT:Block_1_2_Delta", txtDelta1_2)
        GetControlText(getInitialValues, "GT:Block_1_2_Distance", txtDist1_2)
        GetControlText(getInitialValues, "GT:Block_2_Elevation", txtElev2)
        ceResultBuffer.AddDecimalToResult(getInitialValues, "GT:Block_2_3_Grade", CDec(Grade2_3Field.Grade))
        GetControlText(getInitialValues, "GT:Block_2_3_Delta", txtDelta2_3)
        GetControlText(getInitialValues, "GT:Block_2_3_Distance", txtDist2_3)
        GetControlText(getInitialValues, "GT:Block_3_Elevation", txtElev3)
        GetControlText(getInitialValues, "GT:LeaderLength", txtLeaderLength)
        GetControlText(getInitialValues, "GT:LeaderArrow", txtLeaderArrow)
        GetControlText(getInitialValues, "GT:TextSize", txtTextSize)
        GetCheckBox(getInitialValues, "GT:LabelGrade", chkLabelGrade)
        GetCheckBox(getInitialValues, "GT:ShowPercent", chkAppendPct)
        GetCheckBox(getInitialValues, "GT:ShowAtSymbol", chkShowAtSymbol)
        GetCheckBox(getInitialValues, "GT:ShowDelta", chkShowDelta)
        GetCheckBox(getInitialValues, "GT:ShowDistance", chkShowDistance)

        ' Grade options
        Dim GradeStr As String

        ' Each test overwrites GradeStr, so a later button in this list wins; with none checked
        ' GradeStr stays Nothing.
        If rbHoldGrade.Checked Then GradeStr = "Hold Grade"
        If rbHoldDelta.Checked Then GradeStr = "Hold Delta"
        If rbHoldDistance.Checked Then GradeStr = "Hold Distance"
        If rbInterpolate.Checked Then GradeStr = "Interpolate"
        If rbNoBreak.Checked Then GradeStr = "No Break"
        If rbHoldElevation.Checked Then GradeStr = "Hold Elevation"
        ceResultBuffer.AddStringToResult(getInitialValues, "GT:GradeOption", GradeStr)

        ' Distance Option
        If rbDistanceEntity.Checked Then
            ' isPL records whether distances follow the picked entity rather than straight lines,
            ' the same flag SetInitialValues reads.
            ceResultBuffer.AddBooleanToResult(getInitialValues, "GT:isPL", True)
        Else
            ceResultBuffer.AddBooleanToResult(getInitialValues, "GT:isPL", False)

        End If

        ceResultBuffer.AddStringToResult(getInitialValues, "ReturnCode", ReturnMethod)
        ceResultBuffer.AddBooleanToResult(getInitialValues, "GT:Block_2_Location_fixed", Block_2_Location_fixed)
        ' The combo text is copied back into SelectedPointGroup as well as written out, so the
        ' field follows the user's last choice.
        SelectedPointGroup = cboPointGroup.Text
        ceResultBuffer.AddStringToResult(getInitialValues, "SelectedPointGroup", SelectedPointGroup)

    End Function

    ''' <summary>
    ''' CDbl then CDec turns text such as 101.5 into a Decimal entry; non-numeric text throws
    ''' InvalidCastException.
    ''' </summary>
    Public Sub GetControlText(ByRef MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As TextBox)

        ceResultBuffer.AddDecimalToResult(MyResBuff, FieldName, CDec(CDbl(Mycontrol.Text)))

    End Sub

    Public Sub GetCheckBox(ByRef MyResBuff As ResultBuffer, ByVal FieldName As String, ByVal Mycontrol As CheckBox)

        ceResultBuffer.AddBooleanToResult(MyResBuff, FieldName, Mycontrol.Checked)

    End Sub
    Private Sub cmdUpdate_Click(sender As Object, e As EventArgs) Handles cmdUpdate.Click


        Exit Sub

    End Sub

    ''' <summary>
    ''' Closes the dialog only when all calculation and label boxes hold numbers, storing the form
    ''' position per user under the Grade Tool key.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Dim loUserRegistryKey As RegistryKey = Registry.CurrentUser

        ' Nothing is read back while any box holds text that is not a number; the dialog stays open.
        If Not (BoxesHoldNumbers() AndAlso IsNumeric(txtLeaderLength.Text) AndAlso IsNumeric(txtLeaderArrow.Text) AndAlso IsNumeric(txtTextSize.Text)) Then Exit Sub
        ' The result is discarded; the call copies the combo box text into SelectedPointGroup.
        getInitialValues()
        Dim loAppKey As RegistryKey
        ' CreateSubKey opens the key if it exists and creates it otherwise.
        If loAppKey Is Nothing Then loAppKey = loUserRegistryKey.CreateSubKey("Software\Civil Essentials\Grade Tool")

        If Not loAppKey Is Nothing Then
            ' Left and top are stored as DWORD values named x and y.
            loAppKey.SetValue("x", Me.Left, RegistryValueKind.DWord)
            loAppKey.SetValue("y", Me.Top, RegistryValueKind.DWord)
            loAppKey.Close()
        End If

        ' ReturnCode will read EXIT once the form is hidden.
        ReturnMethod = "EXIT"
        Me.Hide()

        Exit Sub

    End Sub

    ''' <summary>
    ''' Hide keeps the form instance and its control values, so getInitialValues can still read them
    ''' together with the code.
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
    ''' Returns the same code as choosing the entity distance option, to pick the reference line
    ''' again.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        ReturnMethod = "PICKREFERENCELINE"
        Me.Hide()

    End Sub
    ''' <summary>
    ''' Acts only on the newly checked button, since CheckedChanged also fires for the one being
    ''' cleared.
    ''' </summary>
    Private Sub rbDistanceEntity_CheckedChanged(sender As Object, e As EventArgs) Handles rbDistanceEntity.CheckedChanged

        If rbDistanceEntity.Checked Then
            ReturnMethod = "PICKREFERENCELINE"
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Switching back to linear distance hides the form at once with REMOVEREFERENCELINE.
    ''' </summary>
    Private Sub rbDistanceLinear_CheckedChanged(sender As Object, e As EventArgs) Handles rbDistanceLinear.CheckedChanged

        If rbDistanceLinear.Checked Then
            ReturnMethod = "REMOVEREFERENCELINE"
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Before GRADES is returned, any option that merges the segments is replaced by Hold Distance.
    ''' Its handler runs HoldElevation, which makes the second segment visible again.
    ''' </summary>
    Private Sub cmdGrades_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrades.Click

        If rbHoldGrade.Checked Or rbNoBreak.Checked Or rbHoldDelta.Checked Then
            rbHoldDistance.Checked = True
        End If

        ReturnMethod = "GRADES"
        Me.Hide()

    End Sub

    ''' <summary>
    ''' FindFile searches the host's support paths for the help file, and ShowHelp opens the
    ''' grade-tool topic. Any exception from either step is swallowed, leaving the dialog unchanged.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        Dim HelpFile As String
        Dim acDb As Database = ceDatabase.GetCurDwg

        Try
            HelpFile = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", acDb, FindFileHint.Default)

            Help.ShowHelp(Me.cmdHelp, HelpFile, "grade-tool.htm")

        Catch ex As System.Exception
        End Try

        Exit Sub

    End Sub

    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click

        Exit Sub

    End Sub

    ''' <summary>
    ''' Merging happens only while txtElev3 is visible. CloseFields2_3 hides it and HoldElevation
    ''' and Interpolate show it, so moving between merging options does not merge twice.
    ''' </summary>
    Private Sub rbHoldDelta_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldDelta.CheckedChanged

        If rbHoldDelta.Checked Then
            If txtElev3.Visible = True Then
                CloseFields2_3()
            End If
        End If
        Exit Sub

    End Sub

    ''' <summary>
    ''' Same guard as Hold Delta, so an already merged segment is left alone.
    ''' </summary>
    Private Sub rbHoldGrade_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldGrade.CheckedChanged

        If rbHoldGrade.Checked Then
            If txtElev3.Visible = True Then
                CloseFields2_3()
            End If
        End If
        Exit Sub

    End Sub

    ''' <summary>
    ''' Hold Distance and Hold Elevation share HoldElevation, which reopens the second segment.
    ''' </summary>
    Private Sub rbHoldDistance_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldDistance.CheckedChanged

        If rbHoldDistance.Checked Then
            HoldElevation()
        End If
        Exit Sub

    End Sub

    ''' <summary>
    ''' Same guard as Hold Delta and Hold Grade.
    ''' </summary>
    Private Sub rbNoBreak_CheckedChanged(sender As Object, e As EventArgs) Handles rbNoBreak.CheckedChanged

        If rbNoBreak.Checked Then
            If txtElev3.Visible = True Then
                CloseFields2_3()
            End If
        End If
        Exit Sub


    End Sub

    Private Sub rbHoldElevation_CheckedChanged(sender As Object, e As EventArgs) Handles rbHoldElevation.CheckedChanged

        If rbHoldElevation.Checked Then
            HoldElevation()
        End If
        Exit Sub

    End Sub

    ''' <summary>
    ''' Runs only for the newly checked button.
    ''' </summary>
    Private Sub rbInterpolate_CheckedChanged(sender As Object, e As EventArgs) Handles rbInterpolate.CheckedChanged

        If rbInterpolate.Checked Then
            Interpolate()
        End If
        Exit Sub

    End Sub

    ''' <summary>
    ''' Reopens the second segment and gives both segments the straight grade from point 1 to point
    ''' 3 over Original_Distance. Example: Elev1 100, end elevation 102, Original_Distance 50 and
    ''' default distance 10 give grade 4, Delta1_2 0.4, Elev2 100.4, Dist2_3 40, Delta2_3 1.6 and
    ''' Elev3 102.
    ''' </summary>
    Private Sub Interpolate()

        Dim Elev1 As Double
        Dim Grd1_2 As Double
        Dim Dist1_2 As Double
        Dim Delta1_2 As Double
        Dim Elev2 As Double
        Dim Grd2_3 As Double
        Dim Dist2_3 As Double
        Dim Delta2_3 As Double
        Dim Elev3 As Double

        ' Nothing is recalculated while any box holds text that is not a number.
        If Not BoxesHoldNumbers() Then Exit Sub
        Elev1 = CDbl(txtElev1.Text)        ' First point Elevation
        Dist1_2 = CDbl(txtDist1_2.Text)           ' Distance between first, second points
        Delta1_2 = CDbl(txtDelta1_2.Text)         ' Elevation difference between first, second points
        Elev2 = CDbl(txtElev2.Text)        ' Second point elevation
        Dist2_3 = CDbl(txtDist2_3.Text)           ' Distance between second, third points
        Delta2_3 = CDbl(txtDelta2_3.Text)         ' Elevation difference between second, third points
        Elev3 = CDbl(txtElev3.Text)        ' Third point elevation

        Grd1_2 = Grade1_2Field.Grade        ' Slope between first and second points
        Grd2_3 = Grade2_3Field.Grade        ' Slope between second and third points

        txtDist2_3.Visible = True
        lblDist2_3.Visible = True
        txtDelta2_3.Visible = True
        lblDelta2_3.Visible = True
        Grade2_3Field.Visible = True
        txtElev3.Visible = True
        lblElev3.Visible = True
        cmdPick3.Visible = True
        ' The box shows point 2's text until the final Elev3 is written below; the local Elev3 was
        ' read before this line.
        txtElev3.Text = txtElev2.Text
        txtDist2_3.Enabled = False
        ' A fixed point 2 keeps its distance locked and the options button hidden.
        If Block_2_Location_fixed = True Then
            txtDist1_2.Enabled = False
            cmdOptions.Visible = False
        Else
            txtDist1_2.Enabled = True
            cmdOptions.Visible = True
        End If
        txtGrade2_3.Enabled = False
        ' A first segment as long as the whole length means the segments were merged, so point 2
        ' goes to Default_Distance instead.
        If Dist1_2 = Original_Distance Then
            Dist1_2 = Default_Distance
        End If
        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
        Dist2_3 = Original_Distance - Dist1_2
        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
        ' Elev3 of 0 marks the merged state, in which txtElev2 holds the end elevation that
        ' CloseFields2_3 moved there.
        If Elev3 = 0 Then
            Elev3 = Elev2
        End If
        ' The grade is rounded to SlopeRounding and Elev3 is rebuilt from it, so it can differ
        ' from the entered end elevation by that rounding.
        Grd1_2 = Math.Round(((Elev3 - Elev1) / Original_Distance * 100), SlopeRounding)
        Grd2_3 = Grd1_2

        Grade1_2Field.Grade = Grd1_2
        Grade2_3Field.Grade = Grd2_3

        Delta1_2 = Dist1_2 * (Grd1_2 / 100)
        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString

        Elev2 = Elev1 + Delta1_2
        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString

        Delta2_3 = Dist2_3 * (Grd2_3 / 100)
        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString

        Elev3 = Elev2 + Delta2_3
        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString

        Exit Sub

    End Sub

    ''' <summary>
    ''' Shows the second segment for Hold Distance and Hold Elevation. If txtElev3 reads 0 (the
    ''' merged state), it rebuilds a break at Default_Distance with Default_Grade and gives the 2→3
    ''' segment the grade that still reaches the old end elevation; otherwise it only changes
    ''' visibility and enabling. Example: Elev1 100, end 102, Original_Distance 50, Default_Distance
    ''' 10, Default_Grade 2 give Delta1_2 0.2, Elev2 100.2, Dist2_3 40, Delta2_3 1.8 and grade 4.5.
    ''' </summary>
    Private Sub HoldElevation()

        Dim Elev1 As Double
        Dim Grd1_2 As Double
        Dim Dist1_2 As Double
        Dim Delta1_2 As Double
        Dim Elev2 As Double
        Dim Grd2_3 As Double
        Dim Dist2_3 As Double
        Dim Delta2_3 As Double
        Dim Elev3 As Double

        ' Nothing is recalculated while any box holds text that is not a number.
        If Not BoxesHoldNumbers() Then Exit Sub
        Elev1 = CDbl(txtElev1.Text)        ' First point Elevation
        Dist1_2 = CDbl(txtDist1_2.Text)           ' Distance between first, second points
        Delta1_2 = CDbl(txtDelta1_2.Text)         ' Elevation difference between first, second points
        Elev2 = CDbl(txtElev2.Text)        ' Second point elevation
        Dist2_3 = CDbl(txtDist2_3.Text)           ' Distance between second, third points
        Delta2_3 = CDbl(txtDelta2_3.Text)         ' Elevation difference between second, third points
        Elev3 = CDbl(txtElev3.Text)        ' Third point elevation

        Grd1_2 = Grade1_2Field.Grade        ' Slope between first and second points
        Grd2_3 = Grade2_3Field.Grade        ' Slope between second and third points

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
        ' Unlike Interpolate, this leaves the 2→3 grade editable.
        txtGrade2_3.Enabled = True
        If Elev3 = 0 Then
            ' While merged, Elev2 holds the end elevation; it is saved before Elev2 is recomputed
            ' so the 2→3 delta can aim at it.
            Dim Saved_Elev2 As Double = Elev2
            txtElev3.Text = txtElev2.Text
            Dist1_2 = Default_Distance
            txtDist1_2.Text = CStr(Math.Round(Dist1_2, DistanceRounding))
            Grd1_2 = Default_Grade
            Grade1_2Field.Grade = Grd1_2
            Delta1_2 = Dist1_2 * (Grd1_2 / 100)
            txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
            Elev2 = Elev1 + Delta1_2
            txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
            Dist2_3 = Original_Distance - Dist1_2
            txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
            Delta2_3 = Saved_Elev2 - Elev2
            txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
            ' A Dist2_3 of 0, when Default_Distance equals Original_Distance, gives an infinite or
            ' NaN grade, since this is Double division.
            Grd2_3 = (Delta2_3 / Dist2_3) * 100
            Grade2_3Field.Grade = Grd2_3
        End If

    End Sub

    ''' <summary>
    ''' Merges the two segments into one from point 1 to point 3. Point 2 takes point 3's elevation,
    ''' the single segment spans Original_Distance, and the second segment's boxes are zeroed and
    ''' hidden. Example: Elev1 100, Elev3 102 and Original_Distance 50 give Delta1_2 2 and grade 4.
    ''' </summary>
    Private Sub CloseFields2_3()

        Dim Elev1 As Double
        Dim Grd1_2 As Double
        Dim Dist1_2 As Double
        Dim Delta1_2 As Double
        Dim Elev2 As Double
        Dim Grd2_3 As Double
        Dim Dist2_3 As Double
        Dim Delta2_3 As Double
        Dim Elev3 As Double

        ' Nothing is recalculated while any box holds text that is not a number.
        If Not BoxesHoldNumbers() Then Exit Sub
        ' Saves the current break so that HoldElevation can restore it when the segment is
        ' reopened.
        Default_Distance = CDbl(txtDist1_2.Text)
        Default_Grade = Grade1_2Field.Grade


        Elev1 = CDbl(txtElev1.Text)        ' First point Elevation
        Dist1_2 = CDbl(txtDist1_2.Text)           ' Distance between first, second points
        Delta1_2 = CDbl(txtDelta1_2.Text)         ' Elevation difference between first, second points
        Elev2 = CDbl(txtElev2.Text)        ' Second point elevation
        Dist2_3 = CDbl(txtDist2_3.Text)           ' Distance between second, third points
        Delta2_3 = CDbl(txtDelta2_3.Text)         ' Elevation difference between second, third points
        Elev3 = CDbl(txtElev3.Text)        ' Third point elevation

        Grd1_2 = Grade1_2Field.Grade
        Grd2_3 = Grade2_3Field.Grade

        ' A fixed point 2 is released here, and the merged segment then spans Distance_1_3 instead
        ' of the loaded sum.
        If Block_2_Location_fixed = True Then
            Block_2_Location_fixed = False
            Original_Distance = Distance_1_3
        End If
        txtElev2.Text = txtElev3.Text
        Dist1_2 = Original_Distance
        Delta1_2 = Elev3 - Elev1
        ' A zero Dist1_2 gives an infinite or NaN grade rather than an exception.
        Grd1_2 = (Delta1_2 / Dist1_2) * 100
        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
        Grade1_2Field.Grade = Grd1_2
        txtDist2_3.Text = "0"
        txtDelta2_3.Text = "0"
        Grade2_3Field.Grade = 0
        ' 0 in txtElev3 is the merged-state marker that HoldElevation and Interpolate test.
        txtElev3.Text = "0"
        txtDist2_3.Visible = False
        lblDist2_3.Visible = False
        txtDelta2_3.Visible = False
        lblDelta2_3.Visible = False
        Grade2_3Field.Visible = False
        txtElev3.Visible = False
        lblElev3.Visible = False
        cmdPick3.Visible = False
        ' While merged, the single distance is the whole length, so its box is locked.
        txtDist1_2.Enabled = False
        cmdOptions.Visible = False
        Exit Sub

    End Sub

    ''' <summary>
    ''' Code that writes these boxes raises TextChanged too, which is why RecalcFields clears
    ''' IsDirty again at its end.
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
    ''' Enter recalculates at once; SuppressKeyPress keeps the key from reaching the box as input.
    ''' </summary>
    Private Sub txtElev1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev1.KeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtElev1"
            Call RecalcFields()
        End If
        Exit Sub

    End Sub

    ''' <summary>
    ''' Leaving the box also recalculates, but after an Enter-driven recalculation IsDirty is False,
    ''' so this does nothing unless the text changed again.
    ''' </summary>
    Private Sub txtElev1_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtElev1.LostFocus

        WhichField = "txtElev1"
        Call RecalcFields()

    End Sub

    Private Sub txtElev2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev2.KeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtElev2"
            Call RecalcFields()
        End If
        Exit Sub

    End Sub

    Private Sub txtElev2_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtElev2.LostFocus

        WhichField = "txtElev2"
        Call RecalcFields()

    End Sub

    Private Sub txtElev3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtElev3.KeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtElev3"
            Call RecalcFields()
        End If
        Exit Sub

    End Sub

    Private Sub txtElev3_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtElev3.LostFocus

        WhichField = "txtElev3"
        Call RecalcFields()

    End Sub

    Private Sub txtDist1_2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDist1_2.KeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtDist1_2"
            Call RecalcFields()
        End If
        Exit Sub

    End Sub

    Private Sub txtDist1_2_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDist1_2.LostFocus

        WhichField = "txtDist1_2"
        Call RecalcFields()

    End Sub

    Private Sub txtDist2_3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDist2_3.KeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtDist2_3"
            Call RecalcFields()
        End If
        Exit Sub

    End Sub

    Private Sub txtDist2_3_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDist2_3.LostFocus

        WhichField = "txtDist2_3"
        Call RecalcFields()

    End Sub

    Private Sub txtDelta1_2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDelta1_2.KeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtDelta1_2"
            Call RecalcFields()
        End If
        Exit Sub

    End Sub

    Private Sub txtDelta1_2_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta1_2.LostFocus

        WhichField = "txtDelta1_2"
        Call RecalcFields()

    End Sub

    Private Sub txtDelta2_3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDelta2_3.KeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtDelta2_3"
            Call RecalcFields()
        End If
        Exit Sub

    End Sub

    Private Sub txtDelta2_3_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelta2_3.LostFocus

        WhichField = "txtDelta2_3"
        Call RecalcFields()

    End Sub

    ''' <summary>
    ''' The retyped grade is read back through the GradeClass getter, which parses the box once its
    ''' text differs from what was last displayed.
    ''' </summary>
    Private Sub txtGrade1_2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGrade1_2.KeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtGrade1_2"
            Call RecalcFields()
        End If
        Exit Sub

    End Sub

    Private Sub txtGrade1_2_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGrade1_2.LostFocus

        WhichField = "txtGrade1_2"
        Call RecalcFields()

    End Sub

    Private Sub txtGrade2_3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGrade2_3.KeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.SuppressKeyPress = True
            WhichField = "txtGrade2_3"
            Call RecalcFields()
        End If
        Exit Sub

    End Sub

    Private Sub txtGrade2_3_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGrade2_3.LostFocus

        WhichField = "txtGrade2_3"
        Call RecalcFields()

    End Sub

    ''' <summary>
    ''' True when every elevation, distance, delta and grade box holds a number.
    ''' </summary>
    Private Function BoxesHoldNumbers() As Boolean
        ' The 2→3 boxes and txtElev3 are checked even while hidden; after CloseFields2_3 they hold
        ' "0", which passes.
        Return IsNumeric(txtElev1.Text) AndAlso IsNumeric(txtElev2.Text) AndAlso IsNumeric(txtElev3.Text) _
            AndAlso IsNumeric(txtDist1_2.Text) AndAlso IsNumeric(txtDelta1_2.Text) _
            AndAlso IsNumeric(txtDist2_3.Text) AndAlso IsNumeric(txtDelta2_3.Text) _
            AndAlso IsNumeric(txtGrade1_2.Text) AndAlso IsNumeric(txtGrade2_3.Text)
    End Function

    ''' <summary>
    ''' Recomputes the boxes that depend on WhichField under the checked grade option, reading every
    ''' value first. Each case writes rounded text but keeps full-precision values in locals for its
    ''' next step, so rounding does not build up within one recalculation.
    ''' </summary>
    Private Sub RecalcFields()

        Dim Elev1 As Double
        Dim Grd1_2 As Double
        Dim Dist1_2 As Double
        Dim Delta1_2 As Double
        Dim Elev2 As Double
        Dim Grd2_3 As Double
        Dim Dist2_3 As Double
        Dim Delta2_3 As Double
        Dim Elev3 As Double

        If IsDirty Then
            ' Nothing is recalculated while any box holds text that is not a number.
            If Not BoxesHoldNumbers() Then Exit Sub
            IsDirty = False

            Elev1 = CDbl(txtElev1.Text)        ' First point Elevation
            Dist1_2 = CDbl(txtDist1_2.Text)           ' Distance between first, second points
            Delta1_2 = CDbl(txtDelta1_2.Text)         ' Elevation difference between first, second points
            Elev2 = CDbl(txtElev2.Text)        ' Second point elevation
            Dist2_3 = CDbl(txtDist2_3.Text)           ' Distance between second, third points
            Delta2_3 = CDbl(txtDelta2_3.Text)         ' Elevation difference between second, third points
            Elev3 = CDbl(txtElev3.Text)        ' Third point elevation

            Grd1_2 = Grade1_2Field.Grade
            Grd2_3 = Grade2_3Field.Grade

            ' Merging options link only the 1→2 quantities. An Elev1 edit keeps the delta, so
            ' Elev1 going from 100 to 101 with Delta 2 moves Elev2 to 103.
            If rbHoldGrade.Checked Or rbNoBreak.Checked Or rbHoldDelta.Checked Then
                Select Case WhichField
                    Case Is = "txtElev1"   ' Changed Elevation 1
                        Elev2 = (Elev1 + Delta1_2)
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                    Case Is = "txtDist1_2"  ' Changed distance 1 to 2
                        MsgBox("Changed Dist 1 to 2 on no break, hold grade, hold delta ")
                    Case Is = "txtDelta1_2" ' Changed Delta 1 to 2
                        Elev2 = (Elev1 + Delta1_2)
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        ' The distance is held, so the grade follows the delta: Delta 2 over 50
                        ' gives 4.
                        Grd1_2 = (Delta1_2 / Dist1_2) * 100
                        Grade1_2Field.Grade = Grd1_2
                    Case Is = "txtGrade1_2"     ' Changed Grade 1 to 2
                        ' Setting the value back redisplays it rounded and records that text as
                        ' displayed, so later reads return the full value.
                        Grade1_2Field.Grade = Grd1_2
                        Delta1_2 = Grd1_2 / 100 * Dist1_2
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev2 = (Elev1 + Delta1_2)
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                    Case Is = "txtElev2"  ' Changed Elevation 2
                        Delta1_2 = (Elev2 - Elev1)
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Grd1_2 = (Delta1_2 / Dist1_2) * 100
                        Grade1_2Field.Grade = Grd1_2
                End Select
            End If

            ' Hold Distance and Hold Elevation keep Original_Distance and Elev3 fixed. Each 1→2
            ' change ends by giving the 2→3 segment whatever delta and grade reach Elev3.
            If rbHoldDistance.Checked Or rbHoldElevation.Checked Then
                Select Case WhichField
                    Case Is = "txtElev1"  ' Changed Elevation 1
                        Elev2 = (Elev1 + Delta1_2)
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case Is = "txtDist1_2"  ' Changed Distance 1 to 2
                        ' Example: Elev1 100, grade 2, Dist1_2 20, Original_Distance 50 and Elev3
                        ' 102 give Delta1_2 0.4, Elev2 100.4, Dist2_3 30, Delta2_3 1.6 and a grade
                        ' of about 5.333.
                        Delta1_2 = Dist1_2 * (Grd1_2 / 100)
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Dist2_3 = Original_Distance - Dist1_2
                        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case Is = "txtDelta1_2"  ' Changed Delta 1 to 2
                        Elev2 = (Elev1 + Delta1_2)
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Grd1_2 = (Delta1_2 / Dist1_2) * 100
                        Grade1_2Field.Grade = Grd1_2
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case Is = "txtGrade1_2"  ' Changed Grade 1 to 2
                        Grade1_2Field.Grade = Grd1_2
                        Delta1_2 = Grd1_2 / 100 * Dist1_2
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev2 = (Elev1 + Delta1_2)
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case Is = "txtElev2"  ' Changed Elevation 2
                        Delta1_2 = (Elev2 - Elev1)
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Grd1_2 = (Delta1_2 / Dist1_2) * 100
                        Grade1_2Field.Grade = Grd1_2
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case Is = "txtDist2_3" ' Changed Distance 2 to 3
                        MsgBox("Distance 2 3 changed")
                    Case Is = "txtDelta2_3"  ' Changed Delta 2 to 3
                        ' Second-segment edits change only point 3; the first segment and point 2
                        ' stay as they are.
                        Grd2_3 = (Delta2_3 / Dist2_3) * 100
                        Elev3 = (Elev2 + Delta2_3)
                        Grade2_3Field.Grade = Grd2_3
                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString
                    Case Is = "txtGrade2_3"  ' Changed Grade 2 to 3
                        Grade2_3Field.Grade = Grd2_3
                        Delta2_3 = Dist2_3 * (Grd2_3 / 100)
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                        Elev3 = Elev2 + Delta2_3
                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString
                    Case Is = "txtElev3" ' Changed Elevation 3
                        Delta2_3 = Elev3 - Elev2
                        Grd2_3 = (Delta2_3 / Dist2_3) * 100
                        Grade2_3Field.Grade = Grd2_3
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                End Select
            End If

            ' For Interpolate, _Grade is the 1→3 grade from the current box values, rounded to
            ' SlopeRounding; the cases keep point 2 on one line where they can.
            If rbInterpolate.Checked Then
                Dim _Grade As Double = Math.Round(((Elev3 - Elev1) / Original_Distance * 100), SlopeRounding)
                Select Case WhichField
                    Case Is = "txtElev1" ' Changed Elevation 1
                        ' Example: Elev1 changed to 99 with Elev3 102 and Original_Distance 50
                        ' gives 6; with Dist1_2 10, Elev2 becomes 99.6 and Elev3 recomputes to
                        ' 102.
                        Grd1_2 = _Grade
                        Grd2_3 = _Grade
                        Grade1_2Field.Grade = Grd1_2
                        Grade2_3Field.Grade = Grd2_3
                        Delta1_2 = Grd1_2 / 100 * Dist1_2
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Delta2_3 = Dist2_3 * (Grd2_3 / 100)
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                        Elev3 = Elev2 + Delta2_3
                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString
                    Case Is = "txtDist1_2" ' Changed Distance 1 to 2
                        Delta1_2 = Dist1_2 * (Grd1_2 / 100)
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev2 = Elev1 + Delta1_2
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Dist2_3 = Original_Distance - Dist1_2
                        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
                        Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(Elev2, Dist2_3, Elev3)
                    Case Is = "txtDelta1_2"  ' Changed Delta 1 to 2
                        Elev2 = (Elev1 + Delta1_2)
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        ' The grade is held, so point 2 slides along it: Delta1_2 of 1 at 4 gives
                        ' Dist1_2 25. A zero grade divides by zero and gives an infinite distance.
                        Dist1_2 = Delta1_2 / (Grd1_2 / 100)
                        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
                        Dist2_3 = Original_Distance - Dist1_2
                        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
                        Delta2_3 = (Elev3 - Elev2)
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                        Grd2_3 = (Delta2_3 / Dist2_3) * 100
                        Grade2_3Field.Grade = Grd2_3
                    ' A new first grade is applied to both segments and projected forward from
                    ' Elev1, so Elev3 moves.
                    Case Is = "txtGrade1_2"  ' Changed Grade 1 to 2
                        Grade1_2Field.Grade = Grd1_2
                        Delta1_2 = Grd1_2 / 100 * Dist1_2
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev2 = (Elev1 + Delta1_2)
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Grd2_3 = Grd1_2
                        Grade2_3Field.Grade = Grd2_3
                        Delta2_3 = Grd2_3 / 100 * Dist2_3
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                        Elev3 = (Elev2 + Delta2_3)
                        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString
                    Case Is = "txtElev2" ' Changed Elevation 2
                        Delta1_2 = (Elev2 - Elev1)
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Dist1_2 = Delta1_2 / (Grd1_2 / 100)
                        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
                        Dist2_3 = Original_Distance - Dist1_2
                        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
                        Delta2_3 = (Elev3 - Elev2)
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                    Case Is = "txtDist2_3" ' Changed Distance 2 to 3
                        MsgBox("Distance 2 3 changed")
                    Case Is = "txtDelta2_3" ' Changed Delta 2 to 3
                        ' Works backward from Elev3: point 2 and the split follow from the held
                        ' 2→3 grade, then Elev1 is recomputed from the first grade.
                        Elev2 = (Elev3 - Delta2_3)
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Dist2_3 = Delta2_3 / (Grd2_3 / 100)
                        txtDist2_3.Text = Math.Round(Dist2_3, DistanceRounding).ToString
                        Dist1_2 = Original_Distance - Dist2_3
                        txtDist1_2.Text = Math.Round(Dist1_2, DistanceRounding).ToString
                        Delta1_2 = Grd1_2 / 100 * Dist1_2
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev1 = Elev2 - Delta1_2
                        txtElev1.Text = Math.Round(Elev1, ElevRounding).ToString
                    Case Is = "txtGrade2_3"  ' Changed Grade 2 to 3
                        MsgBox("Grade 2 3 changed")
                    Case Is = "txtElev3" ' Changed Elevation 3
                        ' Both grades take the new straight grade, and the elevations are rebuilt
                        ' backward from Elev3, with Elev1 last.
                        Grd1_2 = _Grade
                        Grd2_3 = _Grade
                        Grade1_2Field.Grade = Grd1_2
                        Grade2_3Field.Grade = Grd2_3
                        Delta2_3 = Grd2_3 / 100 * Dist2_3
                        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
                        Elev2 = (Elev3 - Delta2_3)
                        txtElev2.Text = Math.Round(Elev2, ElevRounding).ToString
                        Delta1_2 = Dist1_2 * (Grd1_2 / 100)
                        txtDelta1_2.Text = Math.Round(Delta1_2, ElevRounding).ToString
                        Elev1 = (Elev2 - Delta1_2)
                        txtElev1.Text = Math.Round(Elev1, ElevRounding).ToString
                End Select
            End If

            ' The writes above set IsDirty again through TextChanged; clearing it stops the
            ' LostFocus that follows an Enter from recalculating a second time.
            IsDirty = False

        End If  ' Is dirty

    End Sub

    Private Sub Recalc_Elev3_using_Elev2_and_Grade_2_3(ByVal Elev2 As Double, ByVal Grade2_3 As Double, ByVal Dist2_3 As Double, ByVal Elev3 As Double)

        Dim Delta2_3 As Double

        Delta2_3 = Dist2_3 * (Grade2_3 / 100)
        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
        Elev3 = Elev2 + Delta2_3
        txtElev3.Text = Math.Round(Elev3, ElevRounding).ToString

    End Sub

    ''' <summary>
    ''' Gives the 2→3 segment the delta and grade that reach Elev3 from Elev2 over Dist2_3, e.g.
    ''' 100.4 to 102 over 30 gives 1.6 and about 5.333. A Dist2_3 of 0 yields an infinite or NaN
    ''' grade.
    ''' </summary>
    Private Sub Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3(ByVal Elev2 As Double, ByVal Dist2_3 As Double, ByVal Elev3 As Double)

        Dim Delta2_3 As Double
        Dim Grd2_3 As Double

        Delta2_3 = Elev3 - Elev2
        txtDelta2_3.Text = Math.Round(Delta2_3, ElevRounding).ToString
        Grd2_3 = (Delta2_3 / Dist2_3) * 100
        Grade2_3Field.Grade = Grd2_3

    End Sub

    ''' <summary>
    ''' Labelling options follow the checkbox as soon as it changes.
    ''' </summary>
    Private Sub chkLabelGrade_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLabelGrade.CheckedChanged

        GradeFieldsEnableOrDisable()

    End Sub

    Private Sub GradeFieldsEnableOrDisable()
        ' Enable label after "Label Grade" check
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
    ''' Fills the point-group list from the active document's point groups. It leaves out _All
    ''' Points, matched case-insensitively under Option Compare Text, and sorts the names before
    ''' adding them.
    ''' </summary>
    Private Sub frmGradeTool_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim PointGroupsList As ArrayList = New ArrayList
        Dim aecDoc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim pg As Autodesk.AECC.Interop.Land.AeccPointGroup
        Dim PntGrp As String

        For Each pg In aecDoc.PointGroups
            If pg.Name <> "_All Points" Then
                PointGroupsList.Add(pg.Name)
            End If
        Next
        PointGroupsList.Sort()
        For Each PntGrp In PointGroupsList
            cboPointGroup.Items.Add(PntGrp)
        Next

    End Sub

    ''' <summary>
    ''' Shows or hides the options group and widens or narrows the form by the group's width, so
    ''' repeated toggles return to the same size.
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

    ''' <summary>
    ''' Keeps a grade at full precision while showing it rounded in a text box, with two labels
    ''' showing the finer value whenever rounding hid digits. The getter returns the stored value as
    ''' long as the box still shows what the setter last wrote, and parses the box once the user has
    ''' retyped it.
    ''' </summary>
    Public Class GradeClass

        Private myTextBox As TextBox
        Private myLabelBox As Label
        Private myLabelBoxb As Label
        Private _Grade As Double
        Private _LastDisplayed As String = ""
        ''' <summary>
        ''' Places shown in the text box; the first label shows four more.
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
                ' Example with SlopeRounding 4: setting 1.234567 shows 1.2346 in the box and
                ' 1.234567 in the label. While the box still reads 1.2346 the getter returns
                ' 1.234567, and after the user types 2 it returns 2.
                If _LastDisplayed = myTextBox.Text.Trim.ToUpper Then
                    Return _Grade
                Else
                    Return CDbl(myTextBox.Text)
                End If
            End Get
            Set(value As Double)
                _Grade = value
                myLabelBox.Text = Math.Round(_Grade, _SlopeRounding + 4).ToString
                myTextBox.Text = Math.Round(_Grade, _SlopeRounding).ToString
                _LastDisplayed = myTextBox.Text
                ' The labels show only when rounding changed the value; 1.25 at 4 places hides
                ' them.
                If _Grade = Math.Round(_Grade, _SlopeRounding) Then
                    myLabelBox.Visible = False
                    myLabelBoxb.Visible = False
                Else
                    myLabelBox.Visible = True
                    myLabelBoxb.Visible = True
                End If
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                ' Counts as visible when either the box or the first label is showing.
                If myTextBox.Visible Or myLabelBox.Visible Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(value As Boolean)
                myTextBox.Visible = value
                ' The labels stay hidden whenever the rounded display is exact, even when the
                ' value is True.
                If _Grade = Math.Round(_Grade, _SlopeRounding) Then
                    myLabelBox.Visible = False
                    myLabelBoxb.Visible = False
                    Exit Property
                End If
                myLabelBox.Visible = value
                myLabelBoxb.Visible = value
            End Set
        End Property

    End Class

End Class
