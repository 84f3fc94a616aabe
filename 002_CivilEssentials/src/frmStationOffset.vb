' Collects the settings for station and offset labeling and passes them back to the caller as one
' ResultBuffer of keyed groups. The caller can fill ReturnValue and call LoadData to preset the
' controls before showing the form, then read ReturnValue once it closes. OK rebuilds the buffer
' from the controls using the same keys that LoadData reads back. Cancel clears it instead.
Imports System
Imports System.Math
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class frmStationOffset


	''' <summary>
	''' This field is both input and output: LoadData reads it to preset the controls, and OK or
	''' Cancel replaces it before the form closes.
	''' </summary>
	Public ReturnValue As New ResultBuffer

    
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click


        ' Nothing signals a cancel to the caller, and LoadData skips all of its work when it sees
        ' Nothing.
        ReturnValue = Nothing
        Me.Close()

    End Sub
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

		' Starting from a new buffer means the result holds only the values written below, not any
		' that were loaded earlier.
		ReturnValue = New ResultBuffer

			'add form variables to return buffer
		ceResultBuffer.AddStringToResult(ReturnValue, "dist", txtDist.text)
		' Each radio group is stored as an integer code, and only the checked button writes it, so
		' the key is absent if no button in a group is checked. For example, checking Mtext
		' placement stores optlplacetype as 1.
		If rbOffsetFromCL.Checked = True Then ceResultBuffer.AddIntegerToResult(ReturnValue, "optloffsetfrom", 0)
		If rbOffsetFromObject.Checked = True Then ceResultBuffer.AddIntegerToResult(ReturnValue, "optloffsetfrom", 1)
		If rbPlacetypeSoftdesk.Checked = True Then ceResultBuffer.AddIntegerToResult(ReturnValue, "optlplacetype", 0)
		If rbPlacetypeMtext.Checked = True Then ceResultBuffer.AddIntegerToResult(ReturnValue, "optlplacetype", 1)
		If rbPlaceTypeAECCPoint.Checked = True Then ceResultBuffer.AddIntegerToResult(ReturnValue, "optlplacetype", 2)
		If rbPlaceWayPerp.Checked = True Then ceResultBuffer.AddIntegerToResult(ReturnValue, "optlplaceway", 0)
		If rbPlaceWayParallel.Checked = True Then ceResultBuffer.AddIntegerToResult(ReturnValue, "optlplaceway", 1)
		' Checkboxes are stored as booleans, while text boxes below are stored exactly as typed,
		' with no numeric check.
		ceResultBuffer.AddBooleanToResult(ReturnValue, "chkreadable", chkReadable.Checked)
		ceResultBuffer.AddBooleanToResult(ReturnValue, "chkblk", chkBlk.Checked)
		ceResultBuffer.AddBooleanToResult(ReturnValue, "chkoffset", chkOffset.Checked)
		ceResultBuffer.AddBooleanToResult(ReturnValue, "chkstation", chkStation.Checked)
		ceResultBuffer.AddStringToResult(ReturnValue, "txth", txtheight.Text)
		ceResultBuffer.AddStringToResult(ReturnValue, "txtospref", txtOSPref.Text)
		ceResultBuffer.AddStringToResult(ReturnValue, "txtstapref", txtStaPref.Text)
		' This key name differs from its control's name, so LoadData must look up the same key to
		' restore the field.
		ceResultBuffer.AddStringToResult(ReturnValue, "csvfile", txtStaFile.Text)
		ceResultBuffer.AddStringToResult(ReturnValue, "txtcomment", txtComment.Text)


		Me.Close()

    End Sub
    Public Sub LoadData()


        If Not ReturnValue Is Nothing Then

            Dim rbData As ResultBuffer

			' Each group is looked up by key, only its first value is used, and a missing group
			' leaves the control unchanged.
			rbData = ceResultBuffer.GetGroup(ReturnValue, "dist")
			Dim dist As Double
			' Numeric text is shown rounded to two decimals, so "3.14159" becomes "3.14". Text
			' that does not parse is shown unchanged.
			If Not rbData Is Nothing Then txtDist.text = If(Double.TryParse(CStr(rbData.AsArray()(0).Value), dist), CStr(System.Math.Round(dist, 2)), CStr(rbData.AsArray()(0).Value))

			rbData = ceResultBuffer.GetGroup(ReturnValue, "optloffsetfrom")
			If Not rbData Is Nothing Then

				' Codes other than those written by OK leave every button in the group as it was.
				If rbData.AsArray()(0).Value = 0 Then rbOffsetFromCL.Checked = True
				If rbData.AsArray()(0).Value = 1 Then rbOffsetFromObject.Checked = True

			End If
			rbData = ceResultBuffer.GetGroup(ReturnValue, "optlplacetype")
			If Not rbData Is Nothing Then

				If rbData.AsArray()(0).Value = 0 Then rbPlacetypeSoftdesk.Checked = True
				If rbData.AsArray()(0).Value = 1 Then rbPlacetypeMtext.Checked = True
				If rbData.AsArray()(0).Value = 2 Then rbPlaceTypeAECCPoint.Checked = True

			End If
			rbData = ceResultBuffer.GetGroup(ReturnValue, "optlplaceway")
			If Not rbData Is Nothing Then

				If rbData.AsArray()(0).Value = 0 Then rbPlaceWayPerp.Checked = True
				If rbData.AsArray()(0).Value = 1 Then rbPlaceWayParallel.Checked = True

			End If

			rbData= ceResultBuffer.GetGroup(ReturnValue, "chkreadable")
			' The stored boolean is converted back with CType before setting the checkbox.
			If Not rbData Is Nothing Then chkReadable.Checked = CType(rbData.AsArray()(0).Value, Boolean)

			rbData = ceResultBuffer.GetGroup(ReturnValue, "txth")
			Dim height As Double
			If Not rbData Is Nothing Then txtHeight.Text = If(Double.TryParse(CStr(rbData.AsArray()(0).Value), height), CStr(System.Math.Round(height, 2)), CStr(rbData.AsArray()(0).Value))

			rbData = ceResultBuffer.GetGroup(ReturnValue, "chkblk")
			If Not rbData Is Nothing Then chkBlk.Checked = CType(rbData.AsArray()(0).Value, Boolean)

			rbData = ceResultBuffer.GetGroup(ReturnValue, "chkoffset")
			If Not rbData Is Nothing Then chkOffset.Checked = CType(rbData.AsArray()(0).Value, Boolean)

			rbData = ceResultBuffer.GetGroup(ReturnValue, "chkstation")
			If Not rbData Is Nothing Then chkStation.Checked = CType(rbData.AsArray()(0).Value, Boolean)

			rbData = ceResultBuffer.GetGroup(ReturnValue, "txtospref")
			' String groups are assigned straight to the text box without conversion.
			If Not rbData Is Nothing Then txtOSPref.Text = rbData.AsArray()(0).Value

			rbData = ceResultBuffer.GetGroup(ReturnValue, "txtstapref")
			If Not rbData Is Nothing Then txtStaPref.Text = rbData.AsArray()(0).Value

			rbData = ceResultBuffer.GetGroup(ReturnValue, "csvfile")
			If Not rbData Is Nothing Then txtStaFile.Text = rbData.AsArray()(0).Value

			rbData = ceResultBuffer.GetGroup(ReturnValue, "txtcomment")
			If Not rbData Is Nothing Then txtComment.Text = rbData.AsArray()(0).Value


		End If

	End Sub

	''' <summary>
	''' This handler also runs when another placement option unchecks Mtext, so the comment box is
	''' enabled only while Mtext is selected.
	''' </summary>
	Private Sub rbPlacetypeMtext_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbPlacetypeMtext.CheckedChanged
		If rbPlacetypeMtext.Checked = True Then
			txtComment.Enabled = True
		Else
			txtComment.Enabled = False
		End If

	End Sub
End Class
