' A Civil 3D dialog that lets the user choose how points are picked (by selection, by point group
' or by point style), a rounding direction and a precision. The constructor fills both combo lists
' from the active Civil document and starts in selection mode. cmdOK_Click validates the input and
' packs the choices into a four-value ResultBuffer, which callers read through RbRet.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop

Public Class frmAttributeTool

    Private prbRet As ResultBuffer
    Public Property RbRet() As ResultBuffer
        Get
            Return prbRet
        End Get
        Set(ByVal Value As ResultBuffer)
            prbRet = Value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()

        Dim oCivDoc As UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim aecPtGroup As Land.AeccPointGroup
        For Each aecPtGroup In oCivDoc.PointGroups
            cboPointGroup.Items.Add(aecPtGroup.Name)
        Next

        For Each aecPointStyle As Land.AeccPointStyle In oCivDoc.PointStyles
            cboPointStyle.Items.Add(aecPointStyle.Name)
        Next
        ' The drawing's LUPREC variable supplies the starting precision, so the text box shows the
        ' current linear precision.
        txtRoundDecimal.Text = oCivDoc.GetVariable("LUPREC").ToString
        optSelect.Checked = True      'select is the default
        ' Both combos start disabled because selection mode is the default; the CheckedChanged
        ' handlers enable each combo only while its option is checked.
        cboPointGroup.Enabled = False
        cboPointStyle.Enabled = False

    End Sub

    Private Sub cmdOK_Click(sender As Object, e As System.EventArgs) Handles cmdOK.Click
        If optPointGroup.Checked And cboPointGroup.SelectedIndex < 0 Then
            Util.MessageBoxError("Please select point group")
            ' Resetting DialogResult to None stops the form from closing, so the user can fix the
            ' input before prbRet is built.
            Me.DialogResult = DialogResult.None
            Exit Sub
        End If

        If optPointStyle.Checked And cboPointStyle.SelectedIndex < 0 Then
            Util.MessageBoxError("Please select point label style")
            Me.DialogResult = DialogResult.None
            Exit Sub
        End If

        Dim RoundCheck As Double
        If Not Double.TryParse(txtRoundDecimal.Text, RoundCheck) Then
            Util.MessageBoxError("Please enter round decimal value")
            Me.DialogResult = DialogResult.None
            Exit Sub
        End If

        ' Buffer layout: mode (1 select, 2 group, 3 style), then no value or the chosen name, then
        ' rounding (1 up, 2 down, 3 otherwise), then precision. For example, point group "EG",
        ' round down and precision "2" give 2, "EG", 2, 2.0.
        Dim tv1 As TypedValue, tv2 As TypedValue
        If optSelect.Checked Then
            tv1 = New TypedValue(5003, 1)
            tv2 = New TypedValue(5019, Nothing)
        ElseIf optPointGroup.Checked Then
            tv1 = New TypedValue(5003, 2)
            tv2 = New TypedValue(5005, cboPointGroup.SelectedItem.ToString)
        Else
            tv1 = New TypedValue(5003, 3)
            tv2 = New TypedValue(5005, cboPointStyle.SelectedItem.ToString)
        End If
        Dim tv3 As TypedValue
        If optRoundUp.Checked Then
            tv3 = New TypedValue(5003, 1)
        ElseIf optRoundDown.Checked Then
            tv3 = New TypedValue(5003, 2)
        Else
            tv3 = New TypedValue(5003, 3)
        End If
        ' The text already passed TryParse above, so this gives the same value as RoundCheck.
        Dim tv4 As TypedValue = New TypedValue(5001, Convert.ToDouble(txtRoundDecimal.Text))
        prbRet = New ResultBuffer(tv1, tv2, tv3, tv4)

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As System.EventArgs) Handles cmdCancel.Click

    End Sub

    Private Sub optPointGroup_CheckedChanged(sender As Object, e As System.EventArgs) Handles optPointGroup.CheckedChanged
        cboPointGroup.Enabled = optPointGroup.Checked
    End Sub

    Private Sub optPointStyle_CheckedChanged(sender As Object, e As System.EventArgs) Handles optPointStyle.CheckedChanged
        cboPointStyle.Enabled = optPointStyle.Checked
    End Sub
End Class
