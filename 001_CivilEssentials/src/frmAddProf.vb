' A dialog that gathers alignment and profile options and returns them in ReturnValue as named
' groups. Load fills the alignment list from the active drawing, and LoadData restores the
' controls from a buffer saved by an earlier OK. OK rebuilds the buffer from the controls, and
' Cancel clears it.
Imports Autodesk

Public Class frmAddProf
    ''' <summary>
    ''' Starts as an empty buffer, is rebuilt on OK and is set to Nothing on Cancel.
    ''' </summary>
    Public ReturnValue As New AutoCAD.DatabaseServices.ResultBuffer

    Private Sub chkImpAln_CheckedChanged(sender As Object, e As EventArgs) Handles chkImpAln.CheckedChanged
        ' Only the alignment controls follow this box; chkImpProf keeps its state either way.
        Dim visible As Boolean = chkImpAln.Checked
        cboAln.Enabled = visible
        txtAlnName.Enabled = visible
        txtAlnDesc.Enabled = visible
        txtAlnSta.Enabled = visible
        rbProfCenter.Enabled = visible
        rbProfLeft.Enabled = visible
        rbProfRight.Enabled = visible
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' The name is required only when alignment import is on.
        If chkImpAln.Checked = True And txtAlnName.Text = "" Then
            MsgBox("Please fill Alignment Name !")
            Exit Sub
        End If

        ' A new buffer keeps groups from an earlier OK from piling up, and it replaces a Nothing
        ' left by Cancel.
        ReturnValue = New AutoCAD.DatabaseServices.ResultBuffer
        ceResultBuffer.AddStringToResult(ReturnValue, "returncode", "ok")
        ceResultBuffer.AddStringToResult(ReturnValue, "txtalnname", txtAlnName.Text)
        ceResultBuffer.AddStringToResult(ReturnValue, "txtalndesc", txtAlnDesc.Text)
        ceResultBuffer.AddStringToResult(ReturnValue, "txtalnsta", txtAlnSta.Text)
        If chkImpAln.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "chkimpaln", 1)
        Else
            ceResultBuffer.AddIntegerToResult(ReturnValue, "chkimpaln", 0)
        End If

        ' Checked writes 0 and unchecked writes 1; LoadData maps 0 back to checked.
        If chkImpProf.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "chkimpprof", 0)
        Else
            ceResultBuffer.AddIntegerToResult(ReturnValue, "chkimpprof", 1)
        End If

        ' When no radio button is checked, no optlprof group is written, and LoadData then leaves
        ' the buttons as they are.
        If rbProfCenter.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "optlprof", 0)
        End If
        If rbProfLeft.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "optlprof", 1)
        End If
        If rbProfRight.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "optlprof", 2)
        End If

        ' A SelectedIndex of -1 means nothing is selected, so an empty name is stored.
        If cboAln.SelectedIndex >= 0 Then
            ceResultBuffer.AddStringToResult(ReturnValue, "cboaln", cboAln.SelectedItem.ToString)
        Else
            ceResultBuffer.AddStringToResult(ReturnValue, "cboaln", "")
        End If

        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Nothing tells the caller the dialog was cancelled, and LoadData then restores nothing.
        ReturnValue = Nothing
        Me.Hide()
    End Sub

    Private Sub frmAddProf_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim cDoc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim cSite As Autodesk.AECC.Interop.Land.AeccSite
        Dim cAln As Autodesk.AECC.Interop.Land.AeccAlignment

        ' Site alignments come first, then siteless ones, and names are added without removing
        ' duplicates.
        For Each cSite In cDoc.Sites
            For Each cAln In cSite.Alignments
                cboAln.Items.Add(cAln.Name)
            Next
        Next

        For Each cAln In cDoc.AlignmentsSiteless
            cboAln.Items.Add(cAln.Name)
        Next


    End Sub

    Public Sub LoadData()
        If ReturnValue IsNot Nothing Then
            Dim rb As AutoCAD.DatabaseServices.ResultBuffer
            rb = ceResultBuffer.GetGroup(ReturnValue, "txtalnname")
            ' Each group is read through its first value only.
            If rb IsNot Nothing Then txtAlnName.Text = rb.AsArray(0).Value

            rb = ceResultBuffer.GetGroup(ReturnValue, "txtalndesc")
            If rb IsNot Nothing Then txtAlnDesc.Text = rb.AsArray(0).Value

            rb = ceResultBuffer.GetGroup(ReturnValue, "txtalnsta")
            ' Stored text that is not a number is shown as is. Math.Round rounds half to even, so 1.125
            ' shows as "1.12" and 12.3456 as "12.35".
            If rb IsNot Nothing Then
                If IsNumeric(rb.AsArray(0).Value) Then txtAlnSta.Text = Math.Round(CDbl(rb.AsArray(0).Value), 2) Else txtAlnSta.Text = rb.AsArray(0).Value
            End If

            rb = ceResultBuffer.GetGroup(ReturnValue, "cboaln")
            ' Setting SelectedItem to text that is not in the list leaves nothing selected, so the
            ' list must be filled by Load first.
            If rb IsNot Nothing Then cboAln.SelectedItem = rb.AsArray(0).Value


            rb = ceResultBuffer.GetGroup(ReturnValue, "chkimpaln")
            ' The stored integer converts to Boolean, so 1 checks the box and 0 clears it.
            If rb IsNot Nothing Then chkImpAln.Checked = rb.AsArray(0).Value

            rb = ceResultBuffer.GetGroup(ReturnValue, "chkimpprof")
            If rb IsNot Nothing Then chkImpProf.Checked = (rb.AsArray(0).Value = 0)

            rb = ceResultBuffer.GetGroup(ReturnValue, "optlprof")
            If rb IsNot Nothing Then
                ' A value other than 0, 1 or 2 changes none of the radio buttons.
                If rb.AsArray(0).Value = 0 Then
                    rbProfCenter.Checked = True
                ElseIf rb.AsArray(0).Value = 1 Then
                    rbProfLeft.Checked = True
                ElseIf rb.AsArray(0).Value = 2 Then
                    rbProfRight.Checked = True
                End If
            End If

        End If
    End Sub

End Class
