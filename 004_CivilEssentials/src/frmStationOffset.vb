' Shows a dialog of station and offset placement settings and carries them in and out through the
' public ResultBuffer, one named group per setting. LoadData copies whatever groups ReturnValue
' already holds into the controls, so a caller fills ReturnValue first. Clicking OK rebuilds
' ReturnValue from the current controls through the ceResultBuffer helpers, while Cancel sets it
' to Nothing. The key names and the option index values are a contract between cmdOk_Click and
' LoadData.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports CivilEssentials.acApp

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices

Public Class frmStationOffset

    ''' <summary>
    ''' Starts as an empty buffer; only Cancel leaves it Nothing, so after the dialog closes a
    ''' caller can tell a cancel from an OK by checking for Nothing.
    ''' </summary>
    Public ReturnValue As ResultBuffer = New ResultBuffer

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        'If the cancel button is clicked, return nothing
        Me.ReturnValue = Nothing
        Me.Close()
    End Sub

    ''' <summary>
    ''' A fresh buffer is built so that no group from the loaded settings survives; each key written
    ''' here must match the one read in LoadData, or that setting silently stops round-tripping.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        'Create a return buffer 
        Me.ReturnValue = New ResultBuffer

        ' The distance is stored as raw text without validation; LoadData decides whether it is
        ' numeric.
        ceResultBuffer.AddStringToResult(Me.ReturnValue, "dist", Me.txtDist.Text)


        ' Each option group writes the index of its checked button under one key, for example
        ' parallel placement gives 1 under "optlplaceway"; if no button in a group is checked,
        ' that key is left out and LoadData keeps the control's current state.
        If rbOffsetFromCL.Checked Then
            ceResultBuffer.AddIntegerToResult(Me.ReturnValue, "optloffsetfrom", 0)
        End If
        If rbOffsetFromObject.Checked Then
            ceResultBuffer.AddIntegerToResult(Me.ReturnValue, "optloffsetfrom", 1)
        End If
        If rbPlacetypeSoftdesk.Checked Then
            ceResultBuffer.AddIntegerToResult(Me.ReturnValue, "optlplacetype", 0)
        End If
        If rbPlacetypeMtext.Checked Then
            ceResultBuffer.AddIntegerToResult(Me.ReturnValue, "optlplacetype", 1)
        End If
        If rbPlaceTypeAECCPoint.Checked Then
            ceResultBuffer.AddIntegerToResult(Me.ReturnValue, "optlplacetype", 2)
        End If
        If rbPlaceWayPerp.Checked Then
            ceResultBuffer.AddIntegerToResult(Me.ReturnValue, "optlplaceway", 0)
        End If
        If rbPlaceWayParallel.Checked Then
            ceResultBuffer.AddIntegerToResult(Me.ReturnValue, "optlplaceway", 1)
        End If

        ' Checkbox states are stored as Booleans and assigned straight back to Checked in
        ' LoadData.
        ceResultBuffer.AddBooleanToResult(Me.ReturnValue, "chkreadable", Me.chkReadable.Checked)
        ceResultBuffer.AddBooleanToResult(Me.ReturnValue, "chkblk", Me.chkBlk.Checked)
        ceResultBuffer.AddBooleanToResult(Me.ReturnValue, "chkoffset", Me.chkOffset.Checked)
        ceResultBuffer.AddBooleanToResult(Me.ReturnValue, "chkstation", Me.chkStation.Checked)

        'strings
        ceResultBuffer.AddStringToResult(Me.ReturnValue, "txth", Me.txtHeight.Text)
        ceResultBuffer.AddStringToResult(Me.ReturnValue, "txtospref", Me.txtOSPref.Text)
        ceResultBuffer.AddStringToResult(Me.ReturnValue, "txtstapref", Me.txtStaPref.Text)
        ceResultBuffer.AddStringToResult(Me.ReturnValue, "csvfile", Me.txtStaFile.Text)
        ceResultBuffer.AddStringToResult(Me.ReturnValue, "txtcomment", Me.txtComment.Text)

        Me.Close()

    End Sub

    ''' <summary>
    ''' Each key is restored on its own, so a buffer that lacks a key leaves that control as it is,
    ''' and a ReturnValue of Nothing changes nothing at all.
    ''' </summary>
    Public Sub LoadData()

        Dim rb As ResultBuffer

        'parse values
        If Me.ReturnValue IsNot Nothing Then

            rb = ceResultBuffer.GetGroup(Me.ReturnValue, "dist")
            If rb IsNot Nothing Then
                Dim dist As Double
                ' Numeric text is shown rounded to two places, e.g. "12.3456" becomes 12.35; text
                ' that does not parse is shown unchanged so a non-numeric entry is not lost.
                If Double.TryParse(CStr(rb.AsArray(0).Value), dist) Then Me.txtDist.Text = Math.Round(dist, 2) Else Me.txtDist.Text = CStr(rb.AsArray(0).Value)
            End If

            rb = ceResultBuffer.GetGroup(Me.ReturnValue, "optloffsetfrom")
            If rb IsNot Nothing Then
                ' The stored value is compared with the indexes written by cmdOk_Click; any other
                ' value leaves the radio buttons untouched.
                If rb.AsArray(0).Value = 0 Then
                    Me.rbOffsetFromCL.Checked = True
                ElseIf rb.AsArray(0).Value = 1 Then
                    Me.rbOffsetFromObject.Checked = True
                End If
            End If

            rb = ceResultBuffer.GetGroup(Me.ReturnValue, "optlplacetype")
            If rb IsNot Nothing Then

                ' Placement type indexes run 0 to 2 in the order cmdOk_Click assigns them.
                If rb.AsArray(0).Value = 0 Then
                    Me.rbPlacetypeSoftdesk.Checked = True
                ElseIf rb.AsArray(0).Value = 1 Then
                    Me.rbPlacetypeMtext.Checked = True
                ElseIf rb.AsArray(0).Value = 2 Then
                    Me.rbPlaceTypeAECCPoint.Checked = True
                End If

            End If

            rb = ceResultBuffer.GetGroup(Me.ReturnValue, "optlplaceway")
            If rb IsNot Nothing Then
                If rb.AsArray(0).Value = 0 Then
                    Me.rbPlaceWayPerp.Checked = True
                ElseIf rb.AsArray(0).Value = 1 Then
                    Me.rbPlaceWayParallel.Checked = True
                End If
            End If

            rb = ceResultBuffer.GetGroup(Me.ReturnValue, "chkreadable")
            If rb IsNot Nothing Then
                Me.chkReadable.Checked = rb.AsArray(0).Value
            End If

            rb = ceResultBuffer.GetGroup(Me.ReturnValue, "txth")
            If rb IsNot Nothing Then
                Dim height As Double
                ' Height gets the same two-place rounding as the distance, e.g. 2.5 stays 2.5
                ' while 0.125 becomes 0.12 under banker's rounding.
                If Double.TryParse(CStr(rb.AsArray(0).Value), height) Then Me.txtHeight.Text = Math.Round(height, 2) Else Me.txtHeight.Text = CStr(rb.AsArray(0).Value)
            End If

            rb = ceResultBuffer.GetGroup(Me.ReturnValue, "chkblk")
            If rb IsNot Nothing Then
                Me.chkBlk.Checked = rb.AsArray(0).Value
            End If

            rb = ceResultBuffer.GetGroup(Me.ReturnValue, "chkoffset")
            If rb IsNot Nothing Then
                Me.chkOffset.Checked = rb.AsArray(0).Value
            End If

            rb = ceResultBuffer.GetGroup(Me.ReturnValue, "chkstation")
            If rb IsNot Nothing Then
                Me.chkStation.Checked = rb.AsArray(0).Value
            End If

            rb = ceResultBuffer.GetGroup(Me.ReturnValue, "txtospref")
            If rb IsNot Nothing Then
                ' Prefixes, the file path and the comment are copied back verbatim.
                Me.txtOSPref.Text = rb.AsArray(0).Value
            End If

            rb = ceResultBuffer.GetGroup(Me.ReturnValue, "txtstapref")
            If rb IsNot Nothing Then
                Me.txtStaPref.Text = rb.AsArray(0).Value
            End If

            rb = ceResultBuffer.GetGroup(Me.ReturnValue, "csvfile")
            If rb IsNot Nothing Then
                Me.txtStaFile.Text = rb.AsArray(0).Value
            End If

            rb = ceResultBuffer.GetGroup(Me.ReturnValue, "txtcomment")
            If rb IsNot Nothing Then
                Me.txtComment.Text = rb.AsArray(0).Value
            End If

        End If

    End Sub

    Private Sub rbPlacetypeMtext_CheckedChanged(sender As Object, e As EventArgs) Handles rbPlacetypeMtext.CheckedChanged
        ' The comment box is editable only while the mtext placement is selected; checking a radio
        ' button from LoadData also raises this event when its state changes, so restoring the
        ' placement type sets this too.
        If rbPlacetypeMtext.Checked = True Then
            txtComment.Enabled = True
        Else
            txtComment.Enabled = False
        End If
    End Sub
End Class
