' Shows a dialog for station/offset labelling settings and passes them to and from the caller
' through a ResultBuffer, where each setting is a named group. The caller can fill ReturnValue and
' call LoadData to set up the controls before showing the form. OK builds a new ReturnValue from
' the controls, and Cancel sets it to Nothing so the caller can tell the dialog was dismissed.
' Radio groups are stored as integers, check boxes as booleans and text boxes as raw strings.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmStationOffset
    ''' <summary>
    ''' Starts out as an empty buffer, not Nothing. If the form is closed without either button, the
    ''' caller still gets a non-null buffer.
    ''' </summary>
    Public ReturnValue As New ResultBuffer
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ReturnValue = Nothing
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' A new buffer is built each time, so groups from a buffer loaded earlier are not carried
        ' over or written twice.
        ReturnValue = New ResultBuffer
        ceResultBuffer.AddStringToResult(ReturnValue, "dist", txtDist.Text)
        ' If no button in a radio group is checked, that key is left out. LoadData then leaves
        ' that group as it already is.
        If rbOffsetFromCL.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "optloffsetfrom", 0)
        End If
        If rbOffsetFromObject.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "optloffsetfrom", 1)
        End If

        If rbPlacetypeSoftdesk.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "optlplacetype", 0)
        End If
        If rbPlacetypeMtext.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "optlplacetype", 1)
        End If
        If rbPlaceTypeAECCPoint.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "optlplacetype", 2)
        End If

        If rbPlaceWayPerp.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "optlplaceway", 0)
        End If
        If rbPlaceWayParallel.Checked = True Then
            ceResultBuffer.AddIntegerToResult(ReturnValue, "optlplaceway", 1)
        End If

        ' Check boxes are always written, so all four keys are present after OK.
        ceResultBuffer.AddBooleanToResult(ReturnValue, "chkreadable", chkReadable.Checked)
        ceResultBuffer.AddBooleanToResult(ReturnValue, "chkblk", chkBlk.Checked)
        ceResultBuffer.AddBooleanToResult(ReturnValue, "chkoffset", chkOffset.Checked)
        ceResultBuffer.AddBooleanToResult(ReturnValue, "chkstation", chkStation.Checked)

        ' Height, like distance, is kept as the text the user typed, with no check. Parsing
        ' happens only when LoadData reads it back.
        ceResultBuffer.AddStringToResult(ReturnValue, "txth", txtHeight.Text)
        ceResultBuffer.AddStringToResult(ReturnValue, "txtospref", txtOSPref.Text)
        ceResultBuffer.AddStringToResult(ReturnValue, "txtstapref", txtStaPref.Text)
        ceResultBuffer.AddStringToResult(ReturnValue, "csvfile", txtStaFile.Text)

        ' Written even while the box is disabled.
        ceResultBuffer.AddStringToResult(ReturnValue, "txtcomment", txtComment.Text)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Does nothing when ReturnValue is Nothing. Each key is looked up on its own, and a missing
    ''' group leaves its control unchanged, so a buffer that is partial or from an older format
    ''' still loads.
    ''' </summary>
    Public Sub LoadData()
        If ReturnValue IsNot Nothing Then
            Dim ResItem As ResultBuffer = ceResultBuffer.GetGroup(ReturnValue, "dist")
            If ResItem IsNot Nothing Then
                Dim dist As Double
                ' Numeric text is shown rounded to two decimals. For example, "12.3456" becomes
                ' 12.35 and is converted back to text when assigned. Text that does not parse is
                ' shown as stored.
                If Double.TryParse(CStr(ResItem.AsArray(0).Value), dist) Then txtDist.Text = Math.Round(dist, 2) Else txtDist.Text = CStr(ResItem.AsArray(0).Value)
            End If
            ResItem = ceResultBuffer.GetGroup(ReturnValue, "optloffsetfrom")
            If ResItem IsNot Nothing Then
                ' The Object value is compared to an integer through late-bound conversion. Stored
                ' values other than 0 or 1 check no button.
                If ResItem.AsArray(0).Value = 0 Then
                    rbOffsetFromCL.Checked = True
                ElseIf ResItem.AsArray(0).Value = 1 Then
                    rbOffsetFromObject.Checked = True
                End If
            End If
            ResItem = ceResultBuffer.GetGroup(ReturnValue, "optlplacetype")
            If ResItem IsNot Nothing Then
                If ResItem.AsArray(0).Value = 0 Then
                    rbPlacetypeSoftdesk.Checked = True
                ElseIf ResItem.AsArray(0).Value = 1 Then
                    rbPlacetypeMtext.Checked = True
                ElseIf ResItem.AsArray(0).Value = 2 Then
                    rbPlaceTypeAECCPoint.Checked = True
                End If
            End If
            ResItem = ceResultBuffer.GetGroup(ReturnValue, "optlplaceway")
            If ResItem IsNot Nothing Then
                If ResItem.AsArray(0).Value = 0 Then
                    rbPlaceWayPerp.Checked = True
                ElseIf ResItem.AsArray(0).Value = 1 Then
                    rbPlaceWayParallel.Checked = True
                End If
            End If

            ResItem = ceResultBuffer.GetGroup(ReturnValue, "chkreadable")
            If ResItem IsNot Nothing Then
                ' CBool converts the stored value, so a value that cannot be converted throws here
                ' and stops loading any later keys.
                chkReadable.Checked = CBool(ResItem.AsArray(0).Value)
            End If
            ResItem = ceResultBuffer.GetGroup(ReturnValue, "txth")
            If ResItem IsNot Nothing Then
                Dim height As Double
                ' Uses the same rounding rule as distance. For example, a stored "2.5" shows as
                ' 2.5.
                If Double.TryParse(CStr(ResItem.AsArray(0).Value), height) Then txtHeight.Text = Math.Round(height, 2) Else txtHeight.Text = CStr(ResItem.AsArray(0).Value)
            End If
            ResItem = ceResultBuffer.GetGroup(ReturnValue, "chkblk")
            If ResItem IsNot Nothing Then
                chkBlk.Checked = CBool(ResItem.AsArray(0).Value)
            End If
            ResItem = ceResultBuffer.GetGroup(ReturnValue, "chkoffset")
            If ResItem IsNot Nothing Then
                chkOffset.Checked = CBool(ResItem.AsArray(0).Value)
            End If
            ResItem = ceResultBuffer.GetGroup(ReturnValue, "chkstation")
            If ResItem IsNot Nothing Then
                chkStation.Checked = CBool(ResItem.AsArray(0).Value)
            End If
            ResItem = ceResultBuffer.GetGroup(ReturnValue, "txtospref")
            If ResItem IsNot Nothing Then
                txtOSPref.Text = CStr(ResItem.AsArray(0).Value)
            End If
            ResItem = ceResultBuffer.GetGroup(ReturnValue, "txtstapref")
            If ResItem IsNot Nothing Then
                txtStaPref.Text = CStr(ResItem.AsArray(0).Value)
            End If
            ResItem = ceResultBuffer.GetGroup(ReturnValue, "csvfile")
            If ResItem IsNot Nothing Then
                txtStaFile.Text = CStr(ResItem.AsArray(0).Value)
            End If
            ResItem = ceResultBuffer.GetGroup(ReturnValue, "txtcomment")
            If ResItem IsNot Nothing Then
                txtComment.Text = CStr(ResItem.AsArray(0).Value)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Only the MText placement type enables the comment box. Setting the radio in LoadData also
    ''' raises this event, so loading optlplacetype 1 enables the box.
    ''' </summary>
    Private Sub rbPlacetypeMtext_CheckedChanged(sender As Object, e As EventArgs) Handles rbPlacetypeMtext.CheckedChanged
        If rbPlacetypeMtext.Checked = True Then
            txtComment.Enabled = True
        Else
            txtComment.Enabled = False
        End If
    End Sub


End Class
