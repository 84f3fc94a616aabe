' Lists, for one AutoCAD entity, the relationship keys stored under its handle in the
' "ceReference" and "ceUpdate" dictionary entries, showing them in two grids. FillForm must run
' first; it saves the entity so that later edits can rebuild both grids from it. Delete, edit and
' more-info buttons act on the current row of one grid by building a ceRelationShip from the key
' in column 0. Buttons hide the form rather than close it, and the caller reads PickMore
' afterwards to decide whether to offer another pick.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop.Common

Public Class frmRelationshipDiagnose
    ''' <summary>
    ''' Only the Pick button sets this True; FillForm and Close set it back to False.
    ''' </summary>
    Public PickMore As Boolean
    ''' <summary>
    ''' Lets the edit handlers refill the grids after a relationship changes, since they have no
    ''' entity of their own.
    ''' </summary>
    Dim SavedAcadReference As Autodesk.AutoCAD.Interop.Common.AcadEntity

    Public Sub FillForm(ByRef MyAcadObj As AcadEntity)
        SavedAcadReference = MyAcadObj
        Dim Handle As String

        ' If ObjectName throws, the label keeps whatever text it had from an earlier fill.
        Try
            lblEntityName.Text = MyAcadObj.ObjectName
        Catch
            'do nothing
        End Try

        Handle = MyAcadObj.Handle

        ' Each value in the returned buffer is treated as a relationship key; Nothing means no
        ' entry, so that grid stays empty.
        Dim myResultBuffer As ResultBuffer = Util.Read_From_Dictionary("ceReference", Handle)
        Dim RelationShipKey As String

        Dim r As Integer 'row to be added
        Dim C As Integer 'counter
        Dim Rel As ceRelationShip

        ' Clearing both grids first keeps repeated calls from piling up duplicate rows.
        dvReference.Rows.Clear()
        dvUpdate.Rows.Clear()


        If Not myResultBuffer Is Nothing Then
            For C = 0 To myResultBuffer.AsArray.GetUpperBound(0)

                RelationShipKey = myResultBuffer.AsArray()(C).Value

                ' The row is added before the key is parsed, so a key that fails still appears,
                ' with the broken message in column 2; column 1 is never written here.
                r = dvReference.Rows.Add
                Try
                    Rel = New ceRelationShip(RelationShipKey)
                    dvReference.Rows(r).Cells(0).Value = RelationShipKey
                    dvReference.Rows(r).Cells(2).Value = Rel.ToString()
                Catch ex As Exception
                    dvReference.Rows(r).Cells(0).Value = RelationShipKey
                    dvReference.Rows(r).Cells(2).Value = "Invalid Relationship - relationship is broken"
                End Try
            Next C
            myResultBuffer.Dispose()
        End If

        ' Same steps for keys listed under "ceUpdate", filling the second grid.
        myResultBuffer = Util.Read_From_Dictionary("ceUpdate", Handle)

        If Not myResultBuffer Is Nothing Then
            For C = 0 To myResultBuffer.AsArray.GetUpperBound(0)

                RelationShipKey = myResultBuffer.AsArray()(C).Value

                r = dvUpdate.Rows.Add
                Try
                    Rel = New ceRelationShip(RelationShipKey)
                    dvUpdate.Rows(r).Cells(0).Value = RelationShipKey
                    dvUpdate.Rows(r).Cells(2).Value = Rel.ToString()
                Catch ex As Exception
                    dvUpdate.Rows(r).Cells(0).Value = RelationShipKey
                    dvUpdate.Rows(r).Cells(2).Value = "Invalid Relationship - relationship is broken"
                End Try
            Next C
            myResultBuffer.Dispose()
        End If

        ' Reset so a refill triggered by an edit does not carry over an earlier Pick request.
        PickMore = False

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        PickMore = False
        Me.Hide()
    End Sub

    Private Sub cmdPick_Click(sender As Object, e As EventArgs) Handles cmdPick.Click
        PickMore = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The row is removed only after Delete succeeds; if building or deleting the relationship
    ''' throws, the row stays and nothing is reported.
    ''' </summary>
    Private Sub cmdDeleteReference_Click(sender As Object, e As EventArgs) Handles cmdDeleteReference.Click
        Dim Key As String = dvReference.CurrentRow.Cells(0).Value
        Try
            Dim Rel As New ceRelationShip(Key)
            Rel.Delete()
            dvReference.Rows.Remove(dvReference.CurrentRow)
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Private Sub cmdDeleteUpdate_Click(sender As Object, e As EventArgs) Handles cmdDeleteUpdate.Click
        Dim Key As String = dvUpdate.CurrentRow.Cells(0).Value
        Try
            Dim Rel As New ceRelationShip(Key)
            Rel.Delete()
            dvUpdate.Rows.Remove(dvUpdate.CurrentRow)
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Toggles a details view for the current reference row; while it is open the delete buttons
    ''' and the other info button are disabled, so only this button can close it.
    ''' </summary>
    Private Sub cmdMoreInfo1_Click(sender As Object, e As EventArgs) Handles cmdMoreInfo1.Click
        If txtMoreInfo.Visible = True Then
            txtMoreInfo.Text = ""
            txtMoreInfo.Visible = False
            cmdDeleteUpdate.Enabled = True
            cmdDeleteReference.Enabled = True
            cmdMoreInfo1.Text = "More Info"
            MoreInfo2.Enabled = True
        Else
            MoreInfo2.Enabled = False
            cmdMoreInfo1.Text = "Less Info"
            cmdDeleteUpdate.Enabled = False
            cmdDeleteReference.Enabled = False
            txtMoreInfo.Visible = True
            Dim Key As String = dvReference.CurrentRow.Cells(0).Value
            Dim Rel As ceRelationShip = Nothing
            Try
                Rel = New ceRelationShip(Key)
            Catch ex As Exception
                'do nothing
            End Try

            ' A key that fails to parse leaves the text box visible but empty.
            If Rel IsNot Nothing Then
                txtMoreInfo.Text = Rel.ToDescription
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of cmdMoreInfo1_Click, reading the current row of the update grid instead.
    ''' </summary>
    Private Sub MoreInfo2_Click(sender As Object, e As EventArgs) Handles MoreInfo2.Click
        If txtMoreInfo.Visible = True Then
            txtMoreInfo.Text = ""
            txtMoreInfo.Visible = False
            cmdMoreInfo1.Enabled = True
            cmdDeleteUpdate.Enabled = True
            cmdDeleteReference.Enabled = True
            MoreInfo2.Text = "More Info"
        Else
            cmdMoreInfo1.Enabled = False
            MoreInfo2.Text = "Less Info"
            cmdDeleteUpdate.Enabled = False
            cmdDeleteReference.Enabled = False
            txtMoreInfo.Visible = True
            Dim Key As String = dvUpdate.CurrentRow.Cells(0).Value
            Dim Rel As ceRelationShip = Nothing
            Try
                Rel = New ceRelationShip(Key)
            Catch ex As Exception
                'do nothing
            End Try

            If Rel IsNot Nothing Then
                txtMoreInfo.Text = Rel.ToDescription
            End If
        End If
    End Sub
    ''' <summary>
    ''' Bound to cmdEdit2, so it edits the current row of the update grid.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles cmdEdit2.Click
        Dim Key As String = dvUpdate.CurrentRow.Cells(0).Value
        Dim Dia As New frmRelationshipEdit
        Dia.LoadRelationship(Key)
        ' The dialog is modal; the key is reloaded only after it closes, so UpdateTarget sees the
        ' edited relationship.
        Dia.ShowDialog()
        Dia.Dispose()
        Try
            Dim Rel As New ceRelationShip(Key)
            ' If rebuilding or updating throws, the handler exits without refilling, leaving the
            ' grids as they were.
            Rel.UpdateTarget()
        Catch ex As Exception
            'do nothing
            Exit Sub
        End Try

        ' Rebuilds both grids from the saved entity, which also resets PickMore.
        FillForm(SavedAcadReference)
    End Sub

    ''' <summary>
    ''' Same edit, update and refill sequence as for the update grid, applied to the current
    ''' reference row.
    ''' </summary>
    Private Sub cmdEdit1_Click(sender As Object, e As EventArgs) Handles cmdEdit1.Click
        Dim Key As String = dvReference.CurrentRow.Cells(0).Value
        Dim Dia As New frmRelationshipEdit
        Dia.LoadRelationship(Key)
        Dia.ShowDialog()
        Dia.Dispose()
        Try
            Dim Rel As New ceRelationShip(Key)
            Rel.UpdateTarget()
        Catch ex As Exception
            'do nothing
            Exit Sub
        End Try
        FillForm(SavedAcadReference)
    End Sub

    Private Sub frmRelationshipDiagnose_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
