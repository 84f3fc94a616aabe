' Runs a settings dialog that restores earlier choices from a ResultBuffer of named groups and
' hands the edited choices back in the same field. Load reads each group by key into the controls,
' then tries to fill the point group list from Civil 3D's COM document. OK checks the two numeric
' fields, then builds a fresh buffer with the same keys, so the next Load can restore it. The
' caller must set Arguments before the form loads and read it after the form hides. Cancel leaves
' it Nothing.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmLotPt_DCL
    ''' <summary>
    ''' This field works both ways: it carries the previous state into Load and carries the result
    ''' out after Hide. Nothing after Cancel means no result.
    ''' </summary>
    Public Arguments As ResultBuffer 'results buffer container
    ''' <summary>
    ''' Set in Load: True only when the point groups enumerate without an exception.
    ''' </summary>
    Dim IsCivil3d As Boolean 'civil3d determination
    Private Sub frmLotPt_DCL_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        'Dialog Loading Event 
        'a result buffer is being passed so we load the previous form state into this form
        If Not Me.Arguments Is Nothing Then
            Dim rs As ResultBuffer
            'load entity selection mode
            rs = ceResultBuffer.GetGroup(Me.Arguments, "entity_sel")
            If Not rs Is Nothing Then
                ' The stored value is turned into text and compared with the number 1, so VB
                ' compares them as numbers. Any value other than 1, such as 0, selects rbSelect.
                If CObj(rs.AsArray()(0).Value).ToString() = 1 Then
                    rbLayer.Checked = True : rbSelect.Checked = False
                Else
                    rbLayer.Checked = False : rbSelect.Checked = True
                End If
            End If
            'load parameter
            rs = ceResultBuffer.GetGroup(Me.Arguments, "layerp")
            If Not rs Is Nothing Then txtLayer.Text = CObj(rs.AsArray()(0).Value).ToString()
            rs = ceResultBuffer.GetGroup(Me.Arguments, "description")
            If Not rs Is Nothing Then txtDescription.Text = CObj(rs.AsArray()(0).Value).ToString()
            rs = ceResultBuffer.GetGroup(Me.Arguments, "copy_elev")
            If Not rs Is Nothing Then
                ' Codes are 1 for add elevation, 0 for none and 2 for add descriptor. Only code 2
                ' enables the descriptor box. Any other code leaves the radio buttons as they are.
                If CObj(rs.AsArray()(0).Value).ToString() = 1 Then
                    rbAddElevation.Checked = True
                    txtDescriptor.Enabled = False
                ElseIf CObj(rs.AsArray()(0).Value).ToString() = 0 Then
                    rbNone.Checked = True
                    txtDescriptor.Enabled = False
                ElseIf CObj(rs.AsArray()(0).Value).ToString() = 2 Then
                    rbAddDescriptor.Checked = True
                    txtDescriptor.Enabled = True
                End If
            End If
            rs = ceResultBuffer.GetGroup(Me.Arguments, "added_descriptor")
            If Not rs Is Nothing Then txtDescriptor.Text = CObj(rs.AsArray()(0).Value).ToString()
            rs = ceResultBuffer.GetGroup(Me.Arguments, "ptnumber")
            If Not rs Is Nothing Then txtStart.Text = CObj(rs.AsArray()(0).Value).ToString()
            rs = ceResultBuffer.GetGroup(Me.Arguments, "search_window")
            If Not rs Is Nothing Then txtDistance.Text = CObj(rs.AsArray()(0).Value).ToString()
            rs = ceResultBuffer.GetGroup(Me.Arguments, "civil3dpointgroup")
            If Not rs Is Nothing Then
                ' An empty stored name leaves the combo text unchanged.
                If CObj(rs.AsArray()(0).Value).ToString() <> "" Then cboPointGroup.Text = CObj(rs.AsArray()(0).Value).ToString()
            End If
        End If
        'select civil 3d point groups
        Try
            ' Any exception here, for example when the Civil 3D COM objects can't be reached,
            ' hides the point group controls instead of stopping the load.
            Dim AeccDoc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
            ' Iterate through PointGroups collection
            For Each ptgrp As Autodesk.AECC.Interop.Land.AeccPointGroup In AeccDoc.PointGroups
                cboPointGroup.Items.Add(ptgrp.Name) 'each pt group
            Next
            IsCivil3d = True
        Catch ex As System.Exception
            IsCivil3d = False
            cboPointGroup.Visible = False
            lblPointGroup.Visible = False
            gpbxPointGroup.Visible = False
        End Try
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        'Triggers when cancel button is clicked
        Me.Arguments = Nothing
        Me.Hide()
    End Sub
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        'Triggers when ok button is clicked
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
        ' A new buffer replaces the loaded one, so no stale groups carry over. It is built only
        ' after both numbers convert, so a rejected entry leaves Arguments as it was.
        Me.Arguments = New ResultBuffer 'create result buffer

        'store entity selection mode
        If rbLayer.Checked Then
            ceResultBuffer.AddIntegerToResult(Me.Arguments, "entity_sel", 1)
        Else
            ceResultBuffer.AddIntegerToResult(Me.Arguments, "entity_sel", 0)
        End If

        ceResultBuffer.AddStringToResult(Me.Arguments, "layerp", txtLayer.Text)
        ceResultBuffer.AddStringToResult(Me.Arguments, "description", txtDescription.Text)

        'store add elev add descriptor or none checkbox
        If rbAddElevation.Checked Then
            ' This code is stored as text while entity_sel is stored as an integer. Load compares
            ' both numerically, so either form restores.
            ceResultBuffer.AddStringToResult(Me.Arguments, "copy_elev", "1")
        ElseIf rbNone.Checked Then
            ceResultBuffer.AddStringToResult(Me.Arguments, "copy_elev", "0")
        ElseIf rbAddDescriptor.Checked Then
            ceResultBuffer.AddStringToResult(Me.Arguments, "copy_elev", "2")
        End If
        ceResultBuffer.AddStringToResult(Me.Arguments, "added_descriptor", txtDescriptor.Text)
        ceResultBuffer.AddDecimalToResult(Me.Arguments, "ptnumber", ptNumber)
        ceResultBuffer.AddDecimalToResult(Me.Arguments, "search_window", searchWindow)
        ' Whatever text the combo holds is written, including empty text when the point group
        ' controls were hidden.
        ceResultBuffer.AddStringToResult(Me.Arguments, "civil3dpointgroup", cboPointGroup.Text)

        Me.Hide()
    End Sub

    Private Sub rbAddDescriptor_CheckedChanged(sender As Object, e As EventArgs) Handles rbAddDescriptor.CheckedChanged
        ' Keeps the descriptor box editable only while this option is checked, matching how Load
        ' handles code 2.
        If rbAddDescriptor.Checked = True Then
            txtDescriptor.Enabled = True
        Else
            txtDescriptor.Enabled = False
        End If
    End Sub
End Class
