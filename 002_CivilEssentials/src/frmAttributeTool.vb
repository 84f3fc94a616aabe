' Lists the active Civil document's point groups and point styles in a dialog, collects how points
' are chosen and how values are rounded, and on OK packs those choices into a ResultBuffer read
' back through RbRet. The constructor fills the combo boxes and the decimal field. cmdOK_Click
' validates the input, then builds the buffer. The CheckedChanged handlers keep each combo box
' usable only while its own option is checked.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Math
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.Geometry
Public Class frmAttributeTool
    ''' <summary>
    ''' Set only by cmdOK_Click after validation passes, or through the RbRet setter, so a dialog
    ''' closed any other way leaves it unchanged.
    ''' </summary>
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
        Dim doc As AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        For Each pg As AeccPointGroup In doc.PointGroups
            cboPointGroup.Items.Add(pg.Name)
        Next
        For Each ps As AeccPointStyle In doc.PointStyles
            cboPointStyle.Items.Add(ps.Name)
        Next
        '---grab civil precision of length diminsion
        txtRoundDecimal.Text = doc.GetVariable("LUPREC").ToString
        ' Selection is the default mode, so both combo boxes start disabled until their option is
        ' checked.
        optSelect.Checked = True
        cboPointGroup.Enabled = False
        cboPointStyle.Enabled = False

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If optPointGroup.Checked = True And cboPointGroup.SelectedIndex < 0 Then
            Util.MessageBoxError("Please select point group")
            ' Resetting DialogResult to None keeps the dialog open for correction, and prbRet is
            ' not touched.
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            Exit Sub
        End If
        If optPointStyle.Checked = True And cboPointStyle.SelectedIndex < 0 Then
            Util.MessageBoxError("Please select point label style")
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            Exit Sub
        End If
        Dim RoundCheck As Double
        If Not Double.TryParse(txtRoundDecimal.Text, RoundCheck) Then
            Util.MessageBoxError("Please enter round decimal value")
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            Exit Sub
        End If
        Dim TypeCol As TypedValue '---selection type, group name or style name
        Dim NameCol As TypedValue '---name
        ' Codes 1, 2 and 3 mean selection, point group and point style. Selection sends an empty
        ' name value, and the other two send the chosen combo text.
        If optSelect.Checked = True Then
            TypeCol = New TypedValue(5003, 1)
            NameCol = New TypedValue(5019, Nothing)
        ElseIf optPointGroup.Checked = True Then
            TypeCol = New TypedValue(5003, 2)
            NameCol = New TypedValue(5005, cboPointGroup.SelectedItem.ToString)
        Else
            TypeCol = New TypedValue(5003, 3)
            NameCol = New TypedValue(5005, cboPointStyle.SelectedItem.ToString)
        End If
        Dim RoundCol As TypedValue '---round up or down or nearest
        ' Nearest, code 3, is the fallback when neither up nor down is checked.
        If optRoundUp.Checked Then
            RoundCol = New TypedValue(5003, 1)
        ElseIf optRoundDown.Checked Then
            RoundCol = New TypedValue(5003, 2)
        Else
            RoundCol = New TypedValue(5003, 3)
        End If
        Dim RoundVal As TypedValue '---round decimal
        ' Sent for every rounding mode; the text was checked to be a number above.
        RoundVal = New TypedValue(5001, Convert.ToDouble(txtRoundDecimal.Text))
        ' The consumer depends on this fixed order of type, name, rounding mode, decimal.
        prbRet = New ResultBuffer(TypeCol, NameCol, RoundCol, RoundVal)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

    End Sub

    Private Sub optPointGroup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPointGroup.CheckedChanged
        cboPointGroup.Enabled = optPointGroup.Checked
    End Sub

    Private Sub optPointStyle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPointStyle.CheckedChanged
        cboPointStyle.Enabled = optPointStyle.Checked
    End Sub
End Class
