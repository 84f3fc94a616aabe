' A dialog that collects options for placing points on feature lines and packs them into a
' ResultBuffer for the caller. Load fills the point group and label style lists from the active
' Civil 3D database, and the four radio buttons switch which inputs are enabled. OK (after
' validation) and Cancel both set ReturnCode, rebuild Arguments through CreateReturnValues and
' hide the form rather than close it, so the caller reads Arguments once the dialog returns.
' Option Compare Text makes every string comparison here case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmPlacePointsOnFeatureLines

    ''' <summary>
    ''' Set in Load from the active document and read only there, to list point groups and label
    ''' styles.
    ''' </summary>
    Private g_odocument As AeccDatabase

    ''' <summary>
    ''' Name/value pairs for the caller, rebuilt on each OK or Cancel; "returncode" is always the
    ''' first entry.
    ''' </summary>
    Public Arguments As ResultBuffer
    ''' <summary>
    ''' Decides whether CreateReturnValues writes the full option set or only a cancel code.
    ''' </summary>
    Dim ReturnCode As String

    Private Sub frmPlacePointsOnFeatureLines_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts as CANCEL so the only way to report OK is through cmdOk_Click.
        ReturnCode = "CANCEL"

        g_odocument = ceApp.AeccCOMApp.ActiveDocument.Database

        ' Picks the first vertex option from the items already in the list.
        cboVertices.SelectedIndex = 0

        Dim ptgroup As AeccPointGroup
        For Each ptgroup In g_odocument.PointGroups
            ' The built-in all-points group is shown as "<None>"; CreateReturnValues maps that
            ' label back to "_All Points".
            If ptgroup.Name.ToUpper <> "_ALL POINTS" Then
                cboPointGroup.Items.Add(ptgroup.Name)
            Else
                cboPointGroup.Items.Add("<None>")
            End If
        Next
        ' Selects whichever group the collection yields first, which is not necessarily "<None>".
        cboPointGroup.SelectedIndex = 0

        'get the all possible styles from this database
        Dim ltyle As AeccLabelStyle
        For Each ltyle In g_odocument.PointLabelStyles
            cboStyle.Items.Add(ltyle.Name())
        Next
        ' Added after every real style, so it is the last item; CreateReturnValues turns it into
        ' an empty point style.
        cboStyle.Items.Add("<default style / no style>")

        ''select first style
        cboStyle.SelectedIndex = 0

    End Sub

    Private Sub rbInterval_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInterval.CheckedChanged

        ' When checked, only the interval box is enabled; when unchecked, only the interval box is
        ' disabled, and the newly checked button's handler sets the other inputs.
        If rbInterval.Checked = True Then
            txtInterval.Enabled = True
            cboVertices.Enabled = False
            txtTolerance.Enabled = False
        Else
            txtInterval.Enabled = False
        End If

    End Sub

    Private Sub rbSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSelect.CheckedChanged

        If rbSelect.Checked = True Then
            txtInterval.Enabled = False
            cboVertices.Enabled = False
            txtTolerance.Enabled = False
        End If

    End Sub

    Private Sub rbFeatureLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFeatureLine.CheckedChanged

        If rbFeatureLine.Checked = True Then
            txtInterval.Enabled = False
            cboVertices.Enabled = True
            txtTolerance.Enabled = False
        Else
            cboVertices.Enabled = False
        End If

    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' A non-numeric interval or tolerance returns before Arguments is rebuilt, so Arguments
        ' keeps its earlier value and the dialog stays open.
        If rbInterval.Checked = True And Not IsNumeric(txtInterval.Text) Then
            MsgBox("Interval must be a number")
            Exit Sub
        End If
        If rbSelectCogo.Checked = True And Not IsNumeric(txtTolerance.Text) Then
            MsgBox("Tolerance must be a number")
            Exit Sub
        End If
        ' Set only after both number checks pass.
        ReturnCode = "OK"
        CreateReturnValues()
        Me.Hide()
    End Sub

    Private Sub CreateReturnValues()

        ' A fresh buffer on each call, so entries from an earlier OK or Cancel never carry over.
        Arguments = New ResultBuffer

        If ReturnCode = "OK" Then

            ceResultBuffer.AddStringToResult(Arguments, "returncode", "OK")

            ' The first checked button wins; if none is checked, no "method" entry is written, but
            ' the point options still are.
            If rbFeatureLine.Checked = True Then
                ceResultBuffer.AddStringToResult(Arguments, "method", "vertices")
                ceResultBuffer.AddStringToResult(Arguments, "whichvertices", cboVertices.Text)
            ElseIf rbInterval.Checked = True Then
                ceResultBuffer.AddStringToResult(Arguments, "method", "interval")
                ' Depends on the IsNumeric check in cmdOk_Click; for example "2.5" becomes 2.5D.
                ceResultBuffer.AddDecimalToResult(Arguments, "interval", CDec(txtInterval.Text))
            ElseIf rbSelect.Checked = True Then
                ceResultBuffer.AddStringToResult(Arguments, "method", "select")
            ElseIf rbSelectCogo.Checked = True Then
                ceResultBuffer.AddStringToResult(Arguments, "method", "cogo")
                ceResultBuffer.AddDecimalToResult(Arguments, "tolerance", CDec(txtTolerance.Text))
            End If

            'add the point options
            ceResultBuffer.AddStringToResult(Arguments, "pointdescription", txtDescription.Text)

            ' Matches the sentinel in any letter case, because of Option Compare Text.
            If cboStyle.Text = "<default style / no style>" Then
                ceResultBuffer.AddStringToResult(Arguments, "pointstyle", "")
            Else
                ceResultBuffer.AddStringToResult(Arguments, "pointstyle", cboStyle.Text)
            End If

            If cboPointGroup.Text = "<None>" Then
                ' Undoes the relabelling done in Load.
                ceResultBuffer.AddStringToResult(Arguments, "pointgroup", "_All Points")
            Else
                ceResultBuffer.AddStringToResult(Arguments, "pointgroup", cboPointGroup.Text)
            End If

            ' The rotate choice is passed as the combo's raw text, which may be empty.
            ceResultBuffer.AddStringToResult(Arguments, "rotate", cboRotate.Text)

        Else
            ceResultBuffer.AddStringToResult(Arguments, "returncode", "CANCEL")
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Overwrites any earlier OK, so Arguments holds only the cancel code.
        ReturnCode = "CANCEL"
        CreateReturnValues()
        Me.Hide()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim db As Database = ceDatabase.GetCurDwg
        Try
            ' If the help file cannot be found or shown, the empty Catch makes the button do
            ' nothing.
            Dim helpFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, helpFile, "fl-place-blks.htm")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub rbSelectCogo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSelectCogo.CheckedChanged

        ' Enables only the tolerance box, which cmdOk_Click checks for a number when this button
        ' is checked.
        If rbSelectCogo.Checked Then
            txtTolerance.Enabled = True
            txtInterval.Enabled = False
            cboVertices.Enabled = False
        Else
            txtInterval.Enabled = False
        End If

    End Sub

End Class
