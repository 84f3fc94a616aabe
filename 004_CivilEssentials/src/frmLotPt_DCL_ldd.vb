' Lets the user edit point-creation settings that arrive and leave as named groups in the public
' Arguments result buffer. The caller sets Arguments before the form loads. The Load handler then
' copies each group it finds into the matching control, and controls keep their designer values
' when a group is absent. OK checks the two numbers, rebuilds Arguments from the controls under
' the same group names and hides the form. Cancel clears Arguments, so once the form hides the
' caller can tell the two outcomes apart by checking for Nothing.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Public Class frmLotPt_DCL_ldd

    Public Arguments As ResultBuffer
    Dim IsCivil3d As Boolean

    Private Sub frmLotPt_DCL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With no arguments every control keeps its designer state.
        If Arguments Is Nothing = False Then
            Dim res As ResultBuffer = Nothing
            res = ceResultBuffer.GetGroup(Arguments, "entity_sel")
            If res Is Nothing = False Then
                ' Only the first value of a group is used. A flag of 1 picks the layer option, and
                ' any other number, such as 0, picks selection.
                If CDbl(res.AsArray()(0).Value.ToString) = 1 Then
                    rbLayer.Checked = True
                    rbSelect.Checked = False
                Else
                    rbLayer.Checked = False
                    rbSelect.Checked = True
                End If
            End If
            res = ceResultBuffer.GetGroup(Arguments, "layerp")
            If res Is Nothing = False Then
                txtLayer.Text = res.AsArray()(0).Value.ToString
            End If
            res = ceResultBuffer.GetGroup(Arguments, "description")
            If res Is Nothing = False Then
                txtDescription.Text = res.AsArray()(0).Value.ToString
            End If
            res = ceResultBuffer.GetGroup(Arguments, "copy_elev")
            If res Is Nothing = False Then
                ' The value is parsed as a number even though OK writes it as the text "1", "0" or
                ' "2". So "2" reads back as 2 and enables the descriptor box, while any other
                ' number leaves the three option buttons as designed.
                If CDbl(res.AsArray()(0).Value.ToString) = 1 Then
                    rbAddElevation.Checked = True
                    txtDescriptor.Enabled = False
                ElseIf CDbl(res.AsArray()(0).Value.ToString) = 0 Then
                    rbNone.Checked = True
                    txtDescriptor.Enabled = False
                ElseIf CDbl(res.AsArray()(0).Value.ToString) = 2 Then
                    rbAddDescriptor.Checked = True
                    txtDescriptor.Enabled = True
                End If
            End If
            res = ceResultBuffer.GetGroup(Arguments, "added_descriptor")
            If res Is Nothing = False Then
                txtDescriptor.Text = res.AsArray()(0).Value.ToString
            End If
            res = ceResultBuffer.GetGroup(Arguments, "ptnumber")
            If res Is Nothing = False Then
                txtStart.Text = res.AsArray()(0).Value.ToString
            End If
            res = ceResultBuffer.GetGroup(Arguments, "search_window")
            If res Is Nothing = False Then
                txtDistance.Text = res.AsArray()(0).Value.ToString
            End If
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Clearing Arguments is the only cancel signal the caller gets.
        Arguments = Nothing
        ' Hide rather than Close keeps the form instance, so the caller can still read Arguments
        ' after the form disappears.
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' CDec throws on empty or non-numeric text, so both numbers are read before Arguments
        ' is replaced. The dialog then stays open.
        Dim ptNumber As Decimal
        Dim searchWindow As Decimal
        Try
            ptNumber = CDec(txtStart.Text)
            searchWindow = CDec(txtDistance.Text)
        Catch ex As InvalidCastException
            MsgBox("Enter a number for the start number and the distance.")
            Return
        Catch ex As OverflowException
            MsgBox("Enter a number for the start number and the distance.")
            Return
        End Try
        ' A fresh buffer drops any groups the caller passed in that the dialog does not write
        ' back.
        Arguments = New ResultBuffer
        If rbLayer.Checked = True Then
            ceResultBuffer.AddIntegerToResult(Arguments, "entity_sel", 1)
        Else
            ceResultBuffer.AddIntegerToResult(Arguments, "entity_sel", 0)
        End If
        ceResultBuffer.AddStringToResult(Arguments, "layerp", txtLayer.Text)
        ceResultBuffer.AddStringToResult(Arguments, "description", txtDescription.Text)
        ' If no option button is checked, copy_elev is left out of the result.
        If rbAddElevation.Checked = True Then
            ceResultBuffer.AddStringToResult(Arguments, "copy_elev", "1")
        ElseIf rbNone.Checked = True Then
            ceResultBuffer.AddStringToResult(Arguments, "copy_elev", "0")
        ElseIf rbAddDescriptor.Checked = True Then
            ceResultBuffer.AddStringToResult(Arguments, "copy_elev", "2")
        End If
        ceResultBuffer.AddStringToResult(Arguments, "added_descriptor", txtDescriptor.Text)
        ' The two numbers go in as decimals, entity_sel as an integer and everything else as
        ' strings.
        ceResultBuffer.AddDecimalToResult(Arguments, "ptnumber", ptNumber)
        ceResultBuffer.AddDecimalToResult(Arguments, "search_window", searchWindow)
        Me.Hide()
    End Sub

    Private Sub rbAddDescriptor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAddDescriptor.CheckedChanged
        ' Keeps the descriptor box editable only while its option is selected, including when Load
        ' checks that option.
        If rbAddDescriptor.Checked = True Then
            txtDescriptor.Enabled = True
        Else
            txtDescriptor.Enabled = False
        End If
    End Sub

End Class
