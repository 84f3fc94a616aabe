' Collects how to pick Civil 3D points (manual selection, a point group or a point style), a
' rounding mode and a rounding decimal, and packs them into a four-item ResultBuffer exposed
' through RbRet. The constructor fills the two combo boxes from the active document and seeds the
' decimal box. The OK handler validates the inputs, keeping the dialog open on bad input, and
' builds the buffer only once every check passes. The option-button handlers keep each combo
' usable only while its option is checked.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class frmAttributeTool
    Private prbRet As ResultBuffer

    Public Property RbRet As ResultBuffer
        Get
            Return prbRet
        End Get
        Set(ByVal value As ResultBuffer)
            prbRet = value
        End Set
    End Property
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim acDoc As Autodesk.AECC.Interop.UiLand.AeccDocument

        ' Both combo boxes are filled from this one active Civil 3D document, so the names
        ' returned match that drawing.
        acDoc = ceApp.AeccCOMApp.ActiveDocument

        'get the point groups if exists and add it to combobox
        Dim pointGroups As Autodesk.AECC.Interop.Land.AeccPointGroups

        pointGroups = acDoc.PointGroups

        Dim ptgrp As Autodesk.AECC.Interop.Land.AeccPointGroup
        For Each ptgrp In pointGroups
            cboPointGroup.Items.Add(ptgrp.Name)
        Next

        'get the list of point styles if any available
        Dim pointStyles As Autodesk.AECC.Interop.Land.AeccPointStyles
        pointStyles = acDoc.PointStyles
        Dim pntstyle As Autodesk.AECC.Interop.Land.AeccPointStyle
        For Each pntstyle In pointStyles
            cboPointStyle.Items.Add(pntstyle.Name)
        Next

        'get the AECC settings
        txtRoundDecimal.Text = acDoc.GetVariable("LUPREC").ToString
        ' Manual selection is the starting mode, so both combos begin disabled; the CheckedChanged
        ' handlers below enable them.
        optSelect.Checked = True
        cboPointGroup.Enabled = False
        cboPointStyle.Enabled = False

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim dblRoundCheck As Double
        ' Resetting DialogResult to None stops this click from closing the dialog, so the user can
        ' correct the input.
        If optPointGroup.Checked And cboPointGroup.SelectedIndex < 0 Then
            Util.MessageBoxError("Please select point group")
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            Exit Sub
        ElseIf optPointStyle.Checked And cboPointStyle.SelectedIndex < 0 Then
            Util.MessageBoxError("Please select point label style")
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            Exit Sub
        ElseIf Not Double.TryParse(txtRoundDecimal.Text, dblRoundCheck) Then
            Util.MessageBoxError("Please enter round decimal value")
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            Exit Sub

        End If

        'selection option
        Dim tvPointSelectTask, tvGroupOrStyleValue As TypedValue
        If optSelect.Checked Then
            ' The first item codes the mode: 1 for select, 2 for point group and 3 for point
            ' style.
            tvPointSelectTask = New TypedValue(CShort(LispDataType.Int16), 1)
            ' A Nil placeholder keeps the buffer at four items, so the second slot always holds
            ' the group or style name.
            tvGroupOrStyleValue = New TypedValue(CShort(LispDataType.Nil), Nothing)
        ElseIf optPointGroup.Checked Then
            tvPointSelectTask = New TypedValue(CShort(LispDataType.Int16), 2)
            tvGroupOrStyleValue = New TypedValue(CShort(LispDataType.Text), cboPointGroup.SelectedItem.ToString)
        Else
            tvPointSelectTask = New TypedValue(CShort(LispDataType.Int16), 3)
            tvGroupOrStyleValue = New TypedValue(CShort(LispDataType.Text), cboPointStyle.SelectedItem.ToString)
        End If

        'rounding type
        Dim tvRoundType As TypedValue
        ' The rounding mode is coded 1 for up, 2 for down and 3 for the remaining option.
        If optRoundUp.Checked Then
            tvRoundType = New TypedValue(CShort(LispDataType.Int16), 1)
        ElseIf optRoundDown.Checked Then
            tvRoundType = New TypedValue(CShort(LispDataType.Int16), 2)
        Else
            tvRoundType = New TypedValue(CShort(LispDataType.Int16), 3)
        End If

        'rounding value
        Dim tvRoundValue As TypedValue
        tvRoundValue = New TypedValue(CShort(LispDataType.Double), Convert.ToDouble(txtRoundDecimal.Text))

        ' Item order is fixed: mode, name or Nil, rounding mode, then decimal.
        prbRet = New ResultBuffer(tvPointSelectTask, tvGroupOrStyleValue, tvRoundType, tvRoundValue)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

    End Sub

    Private Sub optPointGroup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPointGroup.CheckedChanged
        ' Checking the option enables its combo, and unchecking it disables the combo again.
        cboPointGroup.Enabled = optPointGroup.Checked
    End Sub

    Private Sub optPointStyle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPointStyle.CheckedChanged
        cboPointStyle.Enabled = optPointStyle.Checked
    End Sub
End Class
