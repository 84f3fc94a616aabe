' Edits the settings of a lot-point command through the public Arguments field, a ResultBuffer of
' groups that are keyed by name. Load copies each key that is present into its matching control.
' OK rebuilds Arguments from the controls under the same key names, so the values round-trip
' between runs. Cancel sets Arguments to Nothing instead. Both buttons only hide the form, so
' Arguments can still be read once the dialog is gone.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmLotPt_DCL_ldd
    Public Arguments As ResultBuffer
    Dim IsCivil3d As Boolean


    Private Sub frmLotPt_DCL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        If Arguments Is Nothing = False Then


            ' Each group is looked up by key and skipped when GetGroup returns Nothing, so that
            ' control keeps its designer default; only the first value of a group is read.
            Dim Group_Results As ResultBuffer = ceResultBuffer.GetGroup(Arguments, "entity_sel")
            If Group_Results Is Nothing = False Then
                Dim result As String = Group_Results.AsArray()(0).Value.ToString()
                ' The value goes through ToString and then CDbl, so it reads the same whether it
                ' was stored as an integer or a string, and non-numeric text makes CDbl throw. A
                ' value of 1 selects by layer, and any other number, such as 0, selects objects.
                Dim selectionMode As Double = CDbl(result)
                If selectionMode = 1 Then
                    rbLayer.Checked = True
                    rbSelect.Checked = False
                Else
                    rbLayer.Checked = False
                    rbSelect.Checked = True
                End If
            End If

            Group_Results = ceResultBuffer.GetGroup(Arguments, "layerp")
            If Group_Results Is Nothing = False Then
                Dim result As String = Group_Results.AsArray()(0).Value.ToString()
                txtLayer.Text = result
            End If

            Group_Results = ceResultBuffer.GetGroup(Arguments, "description")
            If Group_Results Is Nothing = False Then
                Dim result As String = Group_Results.AsArray()(0).Value.ToString()
                txtDescription.Text = result
            End If

            Group_Results = ceResultBuffer.GetGroup(Arguments, "copy_elev")
            If Group_Results Is Nothing = False Then
                Dim result As String = Group_Results.AsArray()(0).Value.ToString()
                Dim copyElevMode As Double = CDbl(result)
                ' The values 0, 1 and 2 map to the three elevation options, and only 2 enables the
                ' descriptor box. Any other value checks no option and leaves txtDescriptor
                ' enabled or disabled as it was.
                If copyElevMode = 1 Then
                    rbAddElevation.Checked = True
                    txtDescriptor.Enabled = False
                ElseIf copyElevMode = 0 Then
                    rbNone.Checked = True
                    txtDescriptor.Enabled = False
                ElseIf copyElevMode = 2 Then
                    rbAddDescriptor.Checked = True
                    txtDescriptor.Enabled = True
                End If
            End If

            Group_Results = ceResultBuffer.GetGroup(Arguments, "added_descriptor")
            If Group_Results Is Nothing = False Then
                Dim result As String = Group_Results.AsArray()(0).Value.ToString()
                txtDescriptor.Text = result
            End If


            Group_Results = ceResultBuffer.GetGroup(Arguments, "ptnumber")
            If Group_Results Is Nothing = False Then
                Dim result As String = Group_Results.AsArray()(0).Value.ToString()
                txtStart.Text = result
            End If

            Group_Results = ceResultBuffer.GetGroup(Arguments, "search_window")
            If Group_Results Is Nothing = False Then
                Dim result As String = Group_Results.AsArray()(0).Value.ToString()
                txtDistance.Text = result
            End If


        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Nothing in Arguments marks the dialog as cancelled, and Hide rather than Close keeps the
        ' form instance alive.
        Arguments = Nothing
        Hide()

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
        ' A new buffer replaces the incoming one, so any incoming key that is not written below is
        ' dropped.
        Arguments = New ResultBuffer
        If rbLayer.Checked = True Then
            ' entity_sel is written as an integer while copy_elev is written as a string, but Load
            ' converts both through CDbl, so either form reads back correctly.
            ceResultBuffer.AddIntegerToResult(Arguments, "entity_sel", 1)
        Else
            ceResultBuffer.AddIntegerToResult(Arguments, "entity_sel", 0)
        End If

        ceResultBuffer.AddStringToResult(Arguments, "layerp", txtLayer.Text)


        ceResultBuffer.AddStringToResult(Arguments, "description", txtDescription.Text)


        ' If none of the three options is checked, copy_elev is left out, and the next Load keeps
        ' the elevation controls at their defaults.
        If rbAddElevation.Checked = True Then
            ceResultBuffer.AddStringToResult(Arguments, "copy_elev", "1")
        ElseIf rbNone.Checked = True Then
            ceResultBuffer.AddStringToResult(Arguments, "copy_elev", "0")
        ElseIf rbAddDescriptor.Checked = True Then
            ceResultBuffer.AddStringToResult(Arguments, "copy_elev", "2")
        End If

        ceResultBuffer.AddStringToResult(Arguments, "added_descriptor", txtDescriptor.Text)

        ceResultBuffer.AddDecimalToResult(Arguments, "ptnumber", ptNumber)
        ceResultBuffer.AddDecimalToResult(Arguments, "search_window", searchWindow)

        Hide()
    End Sub

    Private Sub rbAddDescriptor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAddDescriptor.CheckedChanged
        ' Keeps the descriptor box editable only while its option is checked, which also covers
        ' the moment Load checks it.
        If rbAddDescriptor.Checked = True Then
            txtDescriptor.Enabled = True
        Else
            txtDescriptor.Enabled = False
        End If
    End Sub
End Class
