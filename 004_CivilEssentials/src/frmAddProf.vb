' Implements a dialog that gathers alignment and profile import options and packs them into
' ReturnValue as keyed entries through the ceResultBuffer helpers. On load it lists the names of
' the alignments held in each site of the active Civil document, followed by the siteless
' alignments. OK checks input, rebuilds the buffer and closes the form, while Cancel clears the
' buffer. LoadData reads the same keys back, so a buffer saved from an earlier run can restore the
' controls. Option Compare Text makes string comparisons in this file case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class frmAddProf

    ''' <summary>
    ''' Read by the caller once the dialog ends. After Cancel it is Nothing, and LoadData then
    ''' leaves every control unchanged.
    ''' </summary>
    Public ReturnValue As New ResultBuffer
    Private Sub chkImpAln_CheckedChanged(sender As Object, e As EventArgs) Handles chkImpAln.CheckedChanged
        ' The single checkbox state turns all the alignment name, description, station and side
        ' controls on or off together.
        Dim nFlag As Boolean = chkImpAln.Checked
        cboAln.Enabled = nFlag
        txtAlnName.Enabled = nFlag
        txtAlnDesc.Enabled = nFlag
        txtAlnSta.Enabled = nFlag
        rbProfCenter.Enabled = nFlag
        rbProfLeft.Enabled = nFlag
        rbProfRight.Enabled = nFlag
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' An alignment name is only required when alignment import is checked. Otherwise an empty
        ' name passes.
        If (chkImpAln.Checked = True) And (txtAlnName.Text = "") Then
            MsgBox("Please fill Alignment Name !")
            Exit Sub
        End If
        ' A new buffer on each OK keeps entries from an earlier run from building up under the
        ' same keys.
        ReturnValue = New ResultBuffer
        ceResultBuffer.AddStringToResult(ReturnValue, "returncode", "ok")
        ceResultBuffer.AddStringToResult(ReturnValue, "txtalnname", txtAlnName.Text)
        ceResultBuffer.AddStringToResult(ReturnValue, "txtalndesc", txtAlnDesc.Text)
        ceResultBuffer.AddStringToResult(ReturnValue, "txtalnsta", txtAlnSta.Text)
        If chkImpAln.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "chkimpaln", 1)
        Else
            ceResultBuffer.AddIntegerToResult(ReturnValue, "chkimpaln", 0)
        End If

        ' This flag is stored inverted, so checked is saved as 0 and unchecked as 1.
        If chkImpProf.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "chkimpprof", 0)
        Else
            ceResultBuffer.AddIntegerToResult(ReturnValue, "chkimpprof", 1)
        End If

        ' If no option is checked, no optlprof entry is written, and LoadData then keeps the
        ' current option.
        If rbProfCenter.Checked = True Then ceResultBuffer.AddIntegerToResult(ReturnValue, "optlprof", 0)
        If rbProfLeft.Checked = True Then ceResultBuffer.AddIntegerToResult(ReturnValue, "optlprof", 1)
        If rbProfRight.Checked = True Then ceResultBuffer.AddIntegerToResult(ReturnValue, "optlprof", 2)

        ' SelectedIndex is -1 when nothing is chosen, so an empty string is stored.
        If cboAln.SelectedIndex >= 0 Then
            ceResultBuffer.AddStringToResult(ReturnValue, "cboaln", cboAln.SelectedItem.ToString)
        Else
            ceResultBuffer.AddStringToResult(ReturnValue, "cboaln", "")
        End If
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ReturnValue = Nothing
        Me.Hide()
    End Sub

    Private Sub frmAddProf_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim doc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        For Each site As Autodesk.AECC.Interop.Land.AeccSite In doc.Sites
            For Each aln As Autodesk.AECC.Interop.Land.AeccAlignment In site.Alignments
                cboAln.Items.Add(aln.Name)
            Next
        Next

        For Each aln As Autodesk.AECC.Interop.Land.AeccAlignment In doc.AlignmentsSiteless
            cboAln.Items.Add(aln.Name)
        Next
    End Sub

    Public Sub LoadData()
        If IsNothing(ReturnValue) = False Then
            Dim rb As ResultBuffer
            ' Display the Parameter that user selected
            rb = ceResultBuffer.GetGroup(ReturnValue, "txtalnname")
            If IsNothing(rb) = False Then txtAlnName.Text = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(ReturnValue, "txtalndesc")
            If IsNothing(rb) = False Then txtAlnDesc.Text = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(ReturnValue, "txtalnsta")
            ' A numeric start shows rounded, 100.456 as 100.46; other stored text shows as is.
            If IsNothing(rb) = False Then
                If IsNumeric(rb.AsArray()(0).Value) Then txtAlnSta.Text = Math.Round(CDbl(rb.AsArray()(0).Value), 2) Else txtAlnSta.Text = rb.AsArray()(0).Value
            End If
            rb = ceResultBuffer.GetGroup(ReturnValue, "cboaln")
            If IsNothing(rb) = False Then cboAln.SelectedItem = rb.AsArray()(0).Value
            rb = ceResultBuffer.GetGroup(ReturnValue, "chkimpaln")
            ' CBool turns the stored 1 into checked and 0 into unchecked.
            If IsNothing(rb) = False Then chkImpAln.Checked = CBool(rb.AsArray()(0).Value)
            rb = ceResultBuffer.GetGroup(ReturnValue, "chkimpprof")
            ' OK writes 0 for checked.
            If IsNothing(rb) = False Then chkImpProf.Checked = (rb.AsArray()(0).Value = 0)
            rb = ceResultBuffer.GetGroup(ReturnValue, "optlprof")
            If IsNothing(rb) = False Then
                ' A stored value other than 0, 1 or 2 leaves all three options as they are.
                If rb.AsArray()(0).Value = 0 Then
                    rbProfCenter.Checked = True
                ElseIf rb.AsArray()(0).Value = 1 Then
                    rbProfLeft.Checked = True
                ElseIf rb.AsArray()(0).Value = 2 Then
                    rbProfRight.Checked = True
                End If
            End If
        End If
    End Sub
End Class
