' Collects options for importing an alignment and profile and returns them as a ResultBuffer of
' named entries. When the form loads, it fills the alignment list from each site and from siteless
' alignments. OK validates, writes each control's state into ReturnValue under a fixed key and
' closes; Cancel clears ReturnValue and hides. LoadData reads the same keys back, so a buffer from
' an earlier OK can prefill the controls, and the keys written and read must stay in step.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmAddProf
    ''' <summary>
    ''' Holds the dialog's result; it is replaced on each accepted OK and set to Nothing on Cancel.
    ''' </summary>
    Public ReturnValue As New ResultBuffer

    ''' <summary>
    ''' The alignment fields and side buttons are usable only while alignment import is checked;
    ''' LoadData setting this check box also runs this handler.
    ''' </summary>
    Private Sub chkImpAln_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkImpAln.CheckedChanged
        Dim blnCheck As Boolean
        blnCheck = chkImpAln.Checked
        cboAln.Enabled = blnCheck
        txtAlnName.Enabled = blnCheck
        txtAlnDesc.Enabled = blnCheck
        txtAlnSta.Enabled = blnCheck
        rbProfCenter.Enabled = blnCheck
        rbProfLeft.Enabled = blnCheck
        rbProfRight.Enabled = blnCheck
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' The name is required only when alignment import is on; otherwise an empty name passes
        ' and is stored as is.
        If chkImpAln.Checked And txtAlnName.Text = "" Then
            MsgBox("Please fill Alignment Name !")
            Exit Sub
        End If

        ' A fresh buffer is built so entries from a previous OK do not linger alongside the new
        ' ones.
        ReturnValue = New ResultBuffer
        'returncode
        ceResultBuffer.AddStringToResult(ReturnValue, "returncode", "ok")
        ceResultBuffer.AddStringToResult(ReturnValue, "txtalnname", txtAlnName.Text)
        ceResultBuffer.AddStringToResult(ReturnValue, "txtalndesc", txtAlnDesc.Text)
        ceResultBuffer.AddStringToResult(ReturnValue, "txtalnsta", txtAlnSta.Text)
        If chkImpAln.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "chkimpaln", 1)
        Else
            ceResultBuffer.AddIntegerToResult(ReturnValue, "chkimpaln", 0)
        End If
        ' Stored inverted: checked gives 0 and unchecked gives 1, matching the test in LoadData.
        If chkImpProf.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "chkimpprof", 0)
        Else
            ceResultBuffer.AddIntegerToResult(ReturnValue, "chkimpprof", 1)
        End If
        ' Center is 0, left is 1 and right is 2; if no button is checked, no optlprof entry is
        ' written and LoadData leaves the buttons as they are.
        If rbProfCenter.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "optlprof", 0)
        End If
        If rbProfLeft.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "optlprof", 1)
        End If
        If rbProfRight.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "optlprof", 2)
        End If
        ' With nothing selected an empty string is stored, so the cboaln key is always present
        ' after OK.
        If cboAln.SelectedIndex >= 0 Then
            ceResultBuffer.AddStringToResult(ReturnValue, "cboaln", cboAln.SelectedItem.ToString)
        Else
            ceResultBuffer.AddStringToResult(ReturnValue, "cboaln", "")
        End If
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' With the result cleared, a later LoadData call changes nothing.
        ReturnValue = Nothing
        Me.Hide()
    End Sub

    Private Sub frmAddProf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Site alignments are listed first, then siteless ones; names are added in the order met,
        ' duplicates included.
        Dim objDs As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        For Each site As Autodesk.AECC.Interop.Land.AeccSite In objDs.Sites
            For Each acalj As Autodesk.AECC.Interop.Land.AeccAlignment In site.Alignments
                cboAln.Items.Add(acalj.Name)
            Next
        Next
        For Each acalj As Autodesk.AECC.Interop.Land.AeccAlignment In objDs.AlignmentsSiteless
            cboAln.Items.Add(acalj.Name)
        Next
    End Sub

    ''' <summary>
    ''' Restores controls from ReturnValue; each key is optional and only the first value of its
    ''' group is used. The combo is filled only in the Load handler, so a stored cboaln name can
    ''' match only items already listed.
    ''' </summary>
    Sub LoadData()
        If Not ReturnValue Is Nothing Then
            Dim tmpTogLst As ResultBuffer
            tmpTogLst = ceResultBuffer.GetGroup(ReturnValue, "txtalnname")
            If Not tmpTogLst Is Nothing Then txtAlnName.Text = tmpTogLst.AsArray()(0).Value
            tmpTogLst = ceResultBuffer.GetGroup(ReturnValue, "txtalndesc")
            If Not tmpTogLst Is Nothing Then txtAlnDesc.Text = tmpTogLst.AsArray()(0).Value
            tmpTogLst = ceResultBuffer.GetGroup(ReturnValue, "txtalnsta")
            ' The station was stored as text; a number shows rounded to two decimals, e.g. 100.456
            ' as 100.46, and other text shows as is.
            If Not tmpTogLst Is Nothing Then
                If IsNumeric(tmpTogLst.AsArray()(0).Value) Then txtAlnSta.Text = Math.Round(CDbl(tmpTogLst.AsArray()(0).Value), 2) Else txtAlnSta.Text = tmpTogLst.AsArray()(0).Value
            End If
            tmpTogLst = ceResultBuffer.GetGroup(ReturnValue, "cboaln")
            If Not tmpTogLst Is Nothing Then cboAln.SelectedItem = tmpTogLst.AsArray()(0).Value
            tmpTogLst = ceResultBuffer.GetGroup(ReturnValue, "chkimpaln")
            ' The stored integer converts to Boolean, 1 giving True and 0 giving False.
            If Not tmpTogLst Is Nothing Then chkImpAln.Checked = tmpTogLst.AsArray()(0).Value
            tmpTogLst = ceResultBuffer.GetGroup(ReturnValue, "chkimpprof")
            ' OK writes 0 for checked.
            If Not tmpTogLst Is Nothing Then chkImpProf.Checked = (tmpTogLst.AsArray()(0).Value = 0)

            tmpTogLst = ceResultBuffer.GetGroup(ReturnValue, "optlprof")
            If Not tmpTogLst Is Nothing Then
                ' A value other than 0, 1 or 2 leaves the buttons unchanged.
                If tmpTogLst.AsArray()(0).Value = 0 Then
                    rbProfCenter.Checked = True
                ElseIf tmpTogLst.AsArray()(0).Value = 1 Then
                    rbProfLeft.Checked = True
                ElseIf tmpTogLst.AsArray()(0).Value = 2 Then
                    rbProfRight.Checked = True
                End If
            End If
        End If
    End Sub

End Class
