' A dialog that exchanges its settings with the caller through Arguments, a ResultBuffer of named
' groups. On load it fills its controls from whichever groups are present, then tries to list
' Civil 3D point groups through the COM application and hides the point-group controls if that
' fails. On OK it checks the two numeric fields, rebuilds Arguments from scratch under the same
' group names and hides itself. On Cancel it sets Arguments to Nothing, so a Nothing value after
' the form hides marks a cancel.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices
Imports AeccUiLand = Autodesk.AECC.Interop.UiLand
Imports AeccLandApp = Autodesk.AECC.Interop.Land
Public Class frmLotPt_DCL
    ''' <summary>
    ''' Serves as both input and output, so the group names read in Load must match those written in
    ''' cmdOk_Click.
    ''' </summary>
    Public Arguments As ResultBuffer
    ''' <summary>
    ''' Records whether the point-group list could be filled from the COM application.
    ''' </summary>
    Private IsCivil3d As Boolean

    Private Sub frmLotPt_DCL_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim rb As ResultBuffer
        ' With no Arguments, the controls keep their designer defaults, but the point-group lookup
        ' below still runs.
        If Arguments IsNot Nothing Then
            'Get all application arguments
            rb = ceResultBuffer.GetGroup(Arguments, "entity_sel")
            If rb IsNot Nothing Then
                ' A value of 1 selects by layer; any other number, such as 0, selects by picking.
                If CDbl(rb.AsArray(0).Value.ToString) = 1 Then
                    rbLayer.Checked = True
                    rbSelect.Checked = False
                Else
                    rbLayer.Checked = False
                    rbSelect.Checked = True
                End If
            End If
            rb = ceResultBuffer.GetGroup(Arguments, "layerp")
            If rb IsNot Nothing Then
                txtLayer.Text = rb.AsArray(0).Value.ToString
            End If
            rb = ceResultBuffer.GetGroup(Arguments, "description")
            If rb IsNot Nothing Then
                txtDescription.Text = rb.AsArray(0).Value.ToString
            End If
            rb = ceResultBuffer.GetGroup(Arguments, "copy_elev")
            If rb IsNot Nothing Then
                ' copy_elev maps 0 to none, 1 to add elevation and 2 to add descriptor. Any other
                ' value leaves the radio buttons unchanged. Because the value goes through
                ' ToString before CDbl, both the string "1" written by OK and a numeric 1 parse
                ' the same way.
                If CDbl(rb.AsArray(0).Value.ToString) = 1 Then
                    rbAddElevation.Checked = True
                    txtDescriptor.Enabled = False
                ElseIf CDbl(rb.AsArray(0).Value.ToString) = 0 Then
                    rbNone.Checked = True
                    txtDescriptor.Enabled = False
                ElseIf CDbl(rb.AsArray(0).Value.ToString) = 2 Then
                    rbAddDescriptor.Checked = True
                    txtDescriptor.Enabled = True
                End If
            End If
            rb = ceResultBuffer.GetGroup(Arguments, "added_descriptor")
            If rb IsNot Nothing Then
                txtDescriptor.Text = rb.AsArray(0).Value.ToString
            End If
            rb = ceResultBuffer.GetGroup(Arguments, "ptnumber")
            If rb IsNot Nothing Then
                txtStart.Text = rb.AsArray(0).Value.ToString
            End If
            rb = ceResultBuffer.GetGroup(Arguments, "search_window")
            If rb IsNot Nothing Then
                txtDistance.Text = rb.AsArray(0).Value.ToString
            End If
            rb = ceResultBuffer.GetGroup(Arguments, "civil3dpointgroup")
            If rb IsNot Nothing Then
                ' An empty group name keeps the combo box's current text.
                If rb.AsArray(0).Value.ToString <> "" Then
                    cboPointGroup.Text = rb.AsArray(0).Value.ToString
                End If
            End If
        End If

        Try
            'Initialize combo box point group
            Dim oDoc2 As AeccUiLand.AeccDocument = CType(ceApp.AeccCOMApp.ActiveDocument, AeccUiLand.AeccDocument)
            ' Text may already have been set from Arguments before these items are added.
            For Each cit As AeccLandApp.AeccPointGroup In oDoc2.PointGroups
                cboPointGroup.Items.Add(cit.Name)
            Next
            IsCivil3d = True


        Catch ex As Exception
            ' Only the point-group controls are hidden; OK still writes cboPointGroup.Text into
            ' the civil3dpointgroup group.
            IsCivil3d = False
            cboPointGroup.Visible = False
            lblPointGroup.Visible = False
            gpbxPointGroup.Visible = False
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Nothing is the cancel signal, as opposed to a filled buffer.
        Arguments = Nothing
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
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
        ' A new buffer keeps old groups from carrying over. A failed conversion returns before
        ' this line, leaving Arguments as it was.
        Arguments = New ResultBuffer
        If rbLayer.Checked Then
            ceResultBuffer.AddIntegerToResult(Arguments, "entity_sel", 1)
        Else
            ceResultBuffer.AddIntegerToResult(Arguments, "entity_sel", 0)
        End If
        ceResultBuffer.AddStringToResult(Arguments, "layerp", txtLayer.Text)
        ceResultBuffer.AddStringToResult(Arguments, "description", txtDescription.Text)
        ' If no option is checked, the copy_elev group is left out entirely.
        If rbAddElevation.Checked Then
            ceResultBuffer.AddStringToResult(Arguments, "copy_elev", "1")
        ElseIf rbNone.Checked Then
            ceResultBuffer.AddStringToResult(Arguments, "copy_elev", "0")
        ElseIf rbAddDescriptor.Checked Then
            ceResultBuffer.AddStringToResult(Arguments, "copy_elev", "2")
        End If
        ceResultBuffer.AddStringToResult(Arguments, "added_descriptor", txtDescriptor.Text)
        ' For example, a start text of "12" is stored as the Decimal 12.
        ceResultBuffer.AddDecimalToResult(Arguments, "ptnumber", ptNumber)
        ceResultBuffer.AddDecimalToResult(Arguments, "search_window", searchWindow)
        ceResultBuffer.AddStringToResult(Arguments, "civil3dpointgroup", cboPointGroup.Text)
        Me.Hide()
    End Sub

    Private Sub rbAddDescriptor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAddDescriptor.CheckedChanged
        ' Keeps the descriptor box usable only while the add-descriptor option is selected,
        ' matching the state that Load sets.
        If rbAddDescriptor.Checked Then
            txtDescriptor.Enabled = True
        Else
            txtDescriptor.Enabled = False
        End If
    End Sub
End Class
