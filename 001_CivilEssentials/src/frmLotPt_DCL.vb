' Edits lot-point settings kept as named groups in a ResultBuffer. On load each group found in
' Arguments is copied into its control, then the point group list is filled from the active Civil
' 3D document, and the point-group controls are hidden if that fails. OK rebuilds Arguments from
' the controls under the same group names, while Cancel sets it to Nothing. Both only hide the
' form, so the caller reads Arguments afterwards: a new buffer means confirmed, Nothing means
' cancelled.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmLotPt_DCL

    ''' <summary>
    ''' Carries the incoming settings into Load and the outgoing ones back to the caller; it must be
    ''' set before the form first loads for saved values to appear.
    ''' </summary>
    Public Arguments As ResultBuffer

    ''' <summary>
    ''' Set to True only when the Civil 3D point groups could be listed.
    ''' </summary>
    Private IsCivil3d As Boolean
    Private Sub frmLotPt_DCL_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not Arguments Is Nothing Then

            Dim rb As ResultBuffer
            rb = ceResultBuffer.GetGroup(Arguments, "entity_sel")

            If Not rb Is Nothing Then
                ' A value of 1 selects by layer and any other number selects manually, so a stored
                ' 0 checks rbSelect.
                If CDbl(rb.AsArray(0).Value.ToString()) = 1 Then
                    rbLayer.Checked = True
                    rbSelect.Checked = False
                Else
                    rbLayer.Checked = False
                    rbSelect.Checked = True
                End If
            End If

            rb = ceResultBuffer.GetGroup(Arguments, "layerp")

            If Not rb Is Nothing Then
                txtLayer.Text = rb.AsArray(0).Value.ToString()
            End If

            rb = ceResultBuffer.GetGroup(Arguments, "description")

            If Not rb Is Nothing Then
                txtDescription.Text = rb.AsArray(0).Value.ToString()
            End If

            rb = ceResultBuffer.GetGroup(Arguments, "copy_elev")

            If Not rb Is Nothing Then
                ' Only 0, 1 and 2 are mapped, and the descriptor box is enabled only for 2; any
                ' other value leaves the buttons at their designer defaults.
                If CDbl(rb.AsArray(0).Value.ToString()) = 1 Then
                    rbAddElevation.Checked = True
                    Me.txtDescriptor.Enabled = False
                ElseIf CDbl(rb.AsArray(0).Value.ToString()) = 0 Then
                    rbNone.Checked = True
                    Me.txtDescriptor.Enabled = False
                ElseIf CDbl(rb.AsArray(0).Value.ToString()) = 2 Then
                    rbAddDescriptor.Checked = True
                    Me.txtDescriptor.Enabled = True
                End If
            End If

            rb = ceResultBuffer.GetGroup(Arguments, "added_descriptor")

            If Not rb Is Nothing Then
                txtDescriptor.Text = rb.AsArray(0).Value.ToString()
            End If

            rb = ceResultBuffer.GetGroup(Arguments, "ptnumber")

            If Not rb Is Nothing Then
                txtStart.Text = rb.AsArray(0).Value.ToString()
            End If

            rb = ceResultBuffer.GetGroup(Arguments, "search_window")

            If Not rb Is Nothing Then
                txtDistance.Text = rb.AsArray(0).Value.ToString()
            End If

            rb = ceResultBuffer.GetGroup(Arguments, "civil3dpointgroup")

            If Not rb Is Nothing Then
                ' An empty name leaves the combo box text as designed instead of blanking it.
                If rb.AsArray(0).Value.ToString() <> "" Then
                    cboPointGroup.Text = rb.AsArray(0).Value.ToString()
                End If
            End If

        End If

        ' Any exception from the cast or the enumeration is treated as running without Civil 3D.
        Try
            Dim aeccDoc As Autodesk.AECC.Interop.UiLand.AeccDocument = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
            For Each aeccPointGroup As Autodesk.AECC.Interop.Land.AeccPointGroup In aeccDoc.PointGroups
                cboPointGroup.Items.Add(aeccPointGroup.Name)
            Next
            IsCivil3d = True
        Catch ex As Exception
            IsCivil3d = False
            cboPointGroup.Visible = False
            lblPointGroup.Visible = False
            gpbxPointGroup.Visible = False
        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Nothing tells the caller the dialog was cancelled.
        Arguments = Nothing
        Me.Hide()

    End Sub

    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' CDec throws on empty or non-numeric text, so the numbers are read first and the
        ' form stays open until they convert.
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
        ' The buffer is replaced only after both numbers parse, so a rejected entry leaves the
        ' previous Arguments untouched.
        Arguments = New ResultBuffer

        If rbLayer.Checked Then
            ' Written as an integer 1 or 0, which Load compares numerically.
            ceResultBuffer.AddIntegerToResult(Arguments, "entity_sel", 1)
        Else
            ceResultBuffer.AddIntegerToResult(Arguments, "entity_sel", 0)
        End If

        ceResultBuffer.AddStringToResult(Arguments, "layerp", txtLayer.Text)
        ceResultBuffer.AddStringToResult(Arguments, "description", txtDescription.Text)

        ' Stored as the strings "1", "0" or "2", which Load turns back into numbers with CDbl. If
        ' no button is checked, the group is left out.
        If rbAddElevation.Checked Then
            ceResultBuffer.AddStringToResult(Arguments, "copy_elev", "1")
        ElseIf rbNone.Checked Then
            ceResultBuffer.AddStringToResult(Arguments, "copy_elev", "0")
        ElseIf rbAddDescriptor.Checked Then
            ceResultBuffer.AddStringToResult(Arguments, "copy_elev", "2")
        End If

        ceResultBuffer.AddStringToResult(Arguments, "added_descriptor", txtDescriptor.Text)
        ' Both numbers are stored as the parsed decimals, so text "100" is written as 100.
        ceResultBuffer.AddDecimalToResult(Arguments, "ptnumber", ptNumber)
        ceResultBuffer.AddDecimalToResult(Arguments, "search_window", searchWindow)
        ' Written even when the point-group controls are hidden, so the saved name survives a
        ' session without Civil 3D.
        ceResultBuffer.AddStringToResult(Arguments, "civil3dpointgroup", cboPointGroup.Text)

        Me.Hide()

    End Sub

    Private Sub rbAddDescriptor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAddDescriptor.CheckedChanged

        ' Keeps the descriptor box usable only while its option is chosen, matching the state Load
        ' sets.
        If rbAddDescriptor.Checked Then
            txtDescriptor.Enabled = True
        Else
            txtDescriptor.Enabled = False
        End If

    End Sub

End Class
