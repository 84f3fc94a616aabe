' Gathers the options for placing points on feature lines and hands them back to the caller as a
' ResultBuffer of name/value pairs. On load, the form fills its combo boxes from the active Civil
' document's point groups and point label styles. The radio-button handlers enable only the input
' that the chosen placement method uses. OK or Cancel rebuilds Arguments through
' CreateReturnValues and then hides the form rather than closing it, so the caller can still read
' Arguments afterwards.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AutoCAD = Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Aec.DatabaseServices
Imports Autodesk.Aec.Geometry
Imports System.Windows.Forms
Imports System
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand



Public Class frmPlacePointsOnFeatureLines
    Dim g_odocument As AeccDatabase
    Public Arguments As ResultBuffer
    Dim ReturnCode As String

	Private Sub frmPlacePointsOnFeatureLines_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Defaults to CANCEL so that Arguments reports a cancel unless OK passes validation.
        ReturnCode = "CANCEL"
        g_odocument = ceApp.AeccCOMApp.ActiveDocument.Database
        cboVertices.SelectedIndex = 0

        For Each oPG As AeccPointGroup In g_odocument.PointGroups

            ' The built-in all-points group is matched without regard to case and shown as
            ' "<None>". CreateReturnValues turns it back into "_All Points".
            If oPG.Name.ToUpper <> "_ALL POINTS" Then
                cboPointGroup.Items.Add(oPG.Name)
            Else
                cboPointGroup.Items.Add("<None>")
            End If

        Next
        cboPointGroup.SelectedIndex = 0

        For Each oPL As AeccLabelStyle In g_odocument.PointLabelStyles
            cboStyle.Items.Add(oPL.Name)
        Next
        ' This sentinel entry is added after the real styles so that it sorts last, and it is sent
        ' back as an empty style name.
        cboStyle.Items.Add("<default style / no style>")
        cboStyle.SelectedIndex = 0

    End Sub

	Private Sub rbInterval_CheckedChanged(sender As Object, e As EventArgs) Handles rbInterval.CheckedChanged
        If rbInterval.Checked = True Then
            txtInterval.Enabled = True
            cboVertices.Enabled = False
            txtTolerance.Enabled = False
        Else
            txtInterval.Enabled = False
        End If
    End Sub

	Private Sub rbSelect_CheckedChanged(sender As Object, e As EventArgs) Handles rbSelect.CheckedChanged
        If rbSelect.Checked = True Then
            txtInterval.Enabled = False
            cboVertices.Enabled = False
            txtTolerance.Enabled = False
        End If

    End Sub

	Private Sub rbFeatureLine_CheckedChanged(sender As Object, e As EventArgs) Handles rbFeatureLine.CheckedChanged
        If rbFeatureLine.Checked = True Then
            txtInterval.Enabled = False
            cboVertices.Enabled = True
            txtTolerance.Enabled = False
        Else
            cboVertices.Enabled = False
        End If
    End Sub

	''' <summary>
	''' Interval is checked only in interval mode and tolerance only in cogo mode, so other modes
	''' accept any text in those boxes.
	''' </summary>
	Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' Validation runs before Arguments is rebuilt, so a non-numeric interval or tolerance
        ' leaves Arguments as it was and the dialog stays open.
        If rbInterval.Checked = True And Not IsNumeric(txtInterval.Text) = True Then
            MsgBox("Interval must be a number")
            Exit Sub
        End If
        If rbSelectCogo.Checked = True And Not IsNumeric(txtTolerance.Text) = True Then
            MsgBox("Tolerance must be a number")
            Exit Sub
        End If
        ReturnCode = "OK"
        Call CreateReturnValues()
        Me.Hide()

    End Sub
    ''' <summary>
    ''' Starts a fresh buffer on each call. With OK it writes returncode, then method plus that
    ''' method's parameter, then description, style, group and rotate. For example, interval mode
    ''' with "10" gives returncode OK, method interval and interval 10, followed by the shared
    ''' fields. If no radio button is checked, no method pair is written.
    ''' </summary>
    Private Sub CreateReturnValues()

        Arguments = New ResultBuffer

        If ReturnCode = "OK" Then

            ceResultBuffer.AddStringToResult(Arguments, "returncode", "OK")
            ' Only the first checked button in this order is used; vertices mode sends the
            ' selected combo text as is.
            If rbFeatureLine.Checked = True Then
                ceResultBuffer.AddStringToResult(Arguments, "method", "vertices")
                ceResultBuffer.AddStringToResult(Arguments, "whichvertices", cboVertices.Text)

            ElseIf rbInterval.Checked = True Then
                ceResultBuffer.AddStringToResult(Arguments, "method", "interval")
                ceResultBuffer.AddDecimalToResult(Arguments, "interval", txtInterval.Text)

            ElseIf rbSelect.Checked = True Then
                ceResultBuffer.AddStringToResult(Arguments, "method", "select")

            ElseIf rbSelectCogo.Checked = True Then
                ceResultBuffer.AddStringToResult(Arguments, "method", "cogo")
                ceResultBuffer.AddDecimalToResult(Arguments, "tolerance", txtTolerance.Text)
            End If

            ceResultBuffer.AddStringToResult(Arguments, "pointdescription", txtDescription.Text)

            If cboStyle.Text = "<default style / no style>" Then
                ceResultBuffer.AddStringToResult(Arguments, "pointstyle", "")
            Else
                ceResultBuffer.AddStringToResult(Arguments, "pointstyle", cboStyle.Text)
            End If

            If cboPointGroup.Text = "<None>" Then
                ceResultBuffer.AddStringToResult(Arguments, "pointgroup", "_All Points")
            Else
                ceResultBuffer.AddStringToResult(Arguments, "pointgroup", cboPointGroup.Text)
            End If
            
            ceResultBuffer.AddStringToResult(Arguments, "rotate", cboRotate.Text)

        Else
            ceResultBuffer.AddStringToResult(Arguments, "returncode", "CANCEL")
        End If

    End Sub

	Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ReturnCode = "CANCEL"
        Call CreateReturnValues()
        Me.Hide()
    End Sub

	Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
		Dim oDb As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()

		Try
			' Searches the AutoCAD support paths for the help file. Any failure here or in
			' ShowHelp is swallowed, so a missing help file does nothing.
			Dim strPath As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", oDb, FindFileHint.Default)
			Help.ShowHelp(Me.cmdHelp, strPath, "fl-place-blks.htm")
		Catch ex As Exception

		End Try
	End Sub

	Private Sub rbSelectCogo_CheckedChanged(sender As Object, e As EventArgs) Handles rbSelectCogo.CheckedChanged
        If rbSelectCogo.Checked = True Then
            txtTolerance.Enabled = True
            txtInterval.Enabled = False
            cboVertices.Enabled = False
        Else
            txtInterval.Enabled = False
        End If
    End Sub
End Class
