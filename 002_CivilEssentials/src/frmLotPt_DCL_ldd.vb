' Dialog that exchanges point-creation settings with its caller through a ResultBuffer of named
' groups. The caller fills Arguments before showing the form, and Load copies each group that is
' present into the matching control. OK checks the two numeric boxes, builds a new buffer from the
' controls and hides the form. Cancel sets Arguments to Nothing and hides it, so Nothing after
' hiding means the user cancelled.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Public Class frmLotPt_DCL_ldd
    Dim IsCivil3d As Boolean
    ''' <summary>
    ''' Holds input and output: read on Load, replaced on OK, cleared on Cancel.
    ''' </summary>
    Public Arguments As ResultBuffer
    Private Sub frmLotPt_DCL_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If Not Me.Arguments Is Nothing Then
        Dim argument As ResultBuffer
        ' Every group is optional; when GetGroup returns Nothing the control keeps its designer
        ' default. Only the first value of each group is used.
        argument = ceResultBuffer.GetGroup(Me.Arguments, "entity_sel")
        If Not argument Is Nothing Then
            ' The value goes through ToString before CDbl, so an integer 1 and a string "1" both
            ' pick the layer option. Any other number picks selection.
            If CDbl(argument.AsArray()(0).Value.ToString) = 1 Then
                          rbLayer.Checked = True
                         rbSelect.Checked = False
            Else
                          rbLayer.Checked = False
                         rbSelect.Checked = True
              
            End If
            End If
        argument = ceResultBuffer.GetGroup(Me.Arguments, "layerp")
        If Not argument Is Nothing Then
           txtLayer.Text = argument.AsArray()(0).Value.ToString

        End If
            argument = ceResultBuffer.GetGroup(Me.Arguments, "description")
            If Not argument Is Nothing Then
                txtDescription.Text = argument.AsArray()(0).Value.ToString

            End If
            argument = ceResultBuffer.GetGroup(Me.Arguments, "copy_elev")
            If Not argument Is Nothing Then
                ' Codes are 1 for add elevation, 0 for none and 2 for add descriptor. Any other
                ' number leaves the radio buttons untouched. The descriptor box is enabled only
                ' for code 2.
                If CDbl(argument.AsArray()(0).Value.ToString) = 1 Then
                    rbAddElevation.Checked = True
                    txtDescriptor.Enabled = False
                ElseIf CDbl(argument.AsArray()(0).Value.ToString) = 0 Then
                    rbNone.Checked = True
                    txtDescriptor.Enabled = False
                ElseIf CDbl(argument.AsArray()(0).Value.ToString) = 2 Then
                    rbAddDescriptor.Checked = True
                    txtDescriptor.Enabled = True
                End If
            End If
            argument = ceResultBuffer.GetGroup(Me.Arguments, "added_descriptor")
            If Not argument Is Nothing Then
                txtDescriptor.Text = argument.AsArray()(0).Value.ToString

            End If
            argument = ceResultBuffer.GetGroup(Me.Arguments, "ptnumber")
            If Not argument Is Nothing Then
                txtStart.Text = argument.AsArray()(0).Value.ToString

            End If
            argument = ceResultBuffer.GetGroup(Me.Arguments, "search_window")
            If Not argument Is Nothing Then
                txtDistance.Text = argument.AsArray()(0).Value.ToString
            End If

        End If


    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Arguments = Nothing
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(sender As System.Object, e As System.EventArgs) Handles cmdOk.Click
        ' CDec throws on empty or non-numeric text, so both numbers are read before Arguments
        ' is replaced. The dialog then stays open.
        Dim ptNumber As Decimal
        Dim searchWindow As Decimal
        Try
            ptNumber = CDec(Me.txtStart.Text)
            searchWindow = CDec(Me.txtDistance.Text)
        Catch ex As InvalidCastException
            System.Windows.Forms.MessageBox.Show("Enter a number for the start number and the distance.")
            Return
        Catch ex As OverflowException
            System.Windows.Forms.MessageBox.Show("Enter a number for the start number and the distance.")
            Return
        End Try
        ' Built only after both numbers parse, so a rejected entry leaves the previous Arguments
        ' unchanged.
        Me.Arguments = New ResultBuffer
         If Me.rbLayer.Checked Then
            ceResultBuffer.AddIntegerToResult(Me.Arguments, "entity_sel", 1)
        Else
            ceResultBuffer.AddIntegerToResult(Me.Arguments, "entity_sel", 0)
        End If
        ceResultBuffer.AddStringToResult(Me.Arguments, "layerp", Me.txtLayer.Text)
        ceResultBuffer.AddStringToResult(Me.Arguments, "description", Me.txtDescription.Text)

        ' copy_elev is written as the string "0", "1" or "2", while entity_sel is written as an
        ' integer. Load reads both through ToString, so either form round-trips. If no option is
        ' checked, the copy_elev group is left out.
        If Me.rbAddElevation.Checked Then
            ceResultBuffer.AddStringToResult(Me.Arguments, "copy_elev", "1")
        ElseIf Me.rbNone.Checked Then
            ceResultBuffer.AddStringToResult(Me.Arguments, "copy_elev", "0")
        ElseIf Me.rbAddDescriptor.Checked Then
            ceResultBuffer.AddStringToResult(Me.Arguments, "copy_elev", "2")
        End If
        ceResultBuffer.AddStringToResult(Me.Arguments, "added_descriptor", Me.txtDescriptor.Text)
        ceResultBuffer.AddDecimalToResult(Me.Arguments, "ptnumber", ptNumber)
        ceResultBuffer.AddDecimalToResult(Me.Arguments, "search_window", searchWindow)

        ' Hide rather than Close keeps the instance alive, so the caller can still read Arguments.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Keeps the descriptor box enabled only while the add-descriptor option is checked.
    ''' </summary>
    Private Sub rbAddDescriptor_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbAddDescriptor.CheckedChanged
        If Me.rbAddDescriptor.Checked Then
            Me.txtDescriptor.Enabled = True
        Else
            Me.txtDescriptor.Enabled = False
        End If
    End Sub
End Class
