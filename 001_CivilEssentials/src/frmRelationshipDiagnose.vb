' Shows, for one AutoCAD entity, the relationship keys stored under its handle in the
' "ceReference" and "ceUpdate" dictionaries, one grid each, and lets the user inspect, delete or
' edit them. FillForm must run before the form is shown, because it fills both grids and keeps the
' entity so later edits can refresh the view. Every button that leaves the form hides it rather
' than closing it. The caller then reads PickMore to decide whether to let the user pick another
' entity or stop.
Imports Autodesk.AutoCAD.DatabaseServices

Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports acEd = Autodesk.AutoCAD.EditorInput
Imports acDb = Autodesk.AutoCAD.DatabaseServices
Imports acGeo = Autodesk.AutoCAD.Geometry
Imports acInt = Autodesk.AutoCAD.Interop

Public Class frmRelationshipDiagnose
    ''' <summary>
    ''' Set True only by the Pick button. FillForm and Close set it back to False, so the caller
    ''' sees True only when Pick was the last choice.
    ''' </summary>
    Public PickMore As Boolean

    ''' <summary>
    ''' Kept from the last FillForm call so the edit handlers can rebuild both grids after a
    ''' relationship changes.
    ''' </summary>
    Dim SavedAcadReference As acInt.Common.AcadEntity


    Public Sub FillForm(ByRef MyAcadObj As acInt.Common.AcadEntity)
        'Fill the form
        SavedAcadReference = MyAcadObj
        ' If reading ObjectName throws, the label keeps its previous text and filling continues.
        Try
            lblEntityName.Text = MyAcadObj.ObjectName
        Catch ex As Exception 'Getting a catastrophic failure
        End Try

        Dim MyHandle As String = MyAcadObj.Handle


        ' When the entity has no stored references this returns Nothing and the whole reference
        ' section is skipped, leaving the grid empty.
        Dim MyReferenceResults As ResultBuffer = Read_From_Dictionary("ceReference", MyHandle)
        Dim i As Integer
        Dim DictionarySearch As String
        Dim CERel As ceRelationShip
        Dim RowId As Integer

        'First clear the forms
        dvReference.Rows.Clear()
        dvUpdate.Rows.Clear()

        If MyReferenceResults IsNot Nothing Then
            For i = 0 To MyReferenceResults.AsArray.GetUpperBound(0)

                DictionarySearch = MyReferenceResults.AsArray(i).Value
                ' The row is added before parsing so that keys which fail to parse still appear.
                ' Column 0 always holds the raw key, which the delete, info and edit handlers read
                ' back; column 2 holds either the parsed text or the broken marker.
                RowId = dvReference.Rows.Add()
                Try
                    CERel = New ceRelationShip(DictionarySearch)
                    dvReference.Rows(RowId).Cells(0).Value = DictionarySearch

                    dvReference.Rows(RowId).Cells(2).Value = CERel.ToString

                Catch ex As Exception
                    dvReference.Rows(RowId).Cells(0).Value = DictionarySearch

                    dvReference.Rows(RowId).Cells(2).Value = "Invalid Relationship - relationship is broken"
                End Try
            Next
            ' Disposed only after the loop has copied every value into the grid.
            MyReferenceResults.Dispose()
        End If

        ' Same steps as the reference section, but for relationships listed under "ceUpdate".
        Dim MyUpdateResults As ResultBuffer = Read_From_Dictionary("ceUpdate", MyHandle)

        If MyUpdateResults IsNot Nothing Then
            For i = 0 To MyUpdateResults.AsArray.GetUpperBound(0)

                DictionarySearch = MyUpdateResults.AsArray(i).Value
                RowId = dvUpdate.Rows.Add()
                Try
                    CERel = New ceRelationShip(DictionarySearch)
                    dvUpdate.Rows(RowId).Cells(0).Value = DictionarySearch
                    dvUpdate.Rows(RowId).Cells(2).Value = CERel.ToString

                Catch ex As Exception
                    dvUpdate.Rows(RowId).Cells(0).Value = DictionarySearch
                    dvUpdate.Rows(RowId).Cells(2).Value = "Invalid Relationship - relationship is broken"
                End Try

            Next
            MyUpdateResults.Dispose()
        End If


        PickMore = False
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        PickMore = False
        ' Hiding keeps the form instance alive, so the caller can call FillForm again and reshow
        ' it.
        Me.Hide()
    End Sub


    Private Sub cmdPick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPick.Click
        PickMore = True
        Me.Hide()
    End Sub


    Private Sub cmdDeleteReference_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteReference.Click
        Dim RelationShipKey As String = dvReference.CurrentRow.Cells(0).Value
        Try
            Dim MyRel As New ceRelationShip(RelationShipKey)
            MyRel.Delete()
            ' The row is removed only if both parsing and Delete succeed. On any failure the row
            ' stays and nothing is reported.
            dvReference.Rows.Remove(dvReference.CurrentRow)

        Catch ex As Exception
            'Do nothing it errors out
        End Try

    End Sub


    Private Sub cmdDeleteUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteUpdate.Click
        Dim RelationShipKey As String = dvUpdate.CurrentRow.Cells(0).Value
        Try
            Dim MyRel As New ceRelationShip(RelationShipKey)
            MyRel.Delete()
            dvUpdate.Rows.Remove(dvUpdate.CurrentRow)

        Catch ex As Exception
            'Do nothing it errors out
        End Try
    End Sub


    Private Sub cmdMoreInfo1_Click(sender As Object, e As EventArgs) Handles cmdMoreInfo1.Click
        ' Works as a toggle. While details are shown, both delete buttons and the other info
        ' button are disabled, so only one description is open at a time and no row can be deleted
        ' underneath it.
        If txtMoreInfo.Visible Then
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
            Dim RelationShipKey As String = dvReference.CurrentRow.Cells(0).Value
            Dim MyRel As ceRelationShip = Nothing
            Try
                MyRel = New ceRelationShip(RelationShipKey)

            Catch ex As Exception
                'If can't read it leave it as it is
            End Try
            ' If the key could not be parsed, the text box is shown but stays empty.
            If MyRel IsNot Nothing Then
                txtMoreInfo.Text = MyRel.ToDescription()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of cmdMoreInfo1_Click, but it describes the selected row of the update grid.
    ''' </summary>
    Private Sub MoreInfo2_Click(sender As Object, e As EventArgs) Handles MoreInfo2.Click
        If txtMoreInfo.Visible Then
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
            Dim RelationShipKey As String = dvUpdate.CurrentRow.Cells(0).Value
            Dim MyRel As ceRelationShip = Nothing
            Try
                MyRel = New ceRelationShip(RelationShipKey)

            Catch ex As Exception
                'If can't read it leave it as it is
            End Try
            If MyRel IsNot Nothing Then
                txtMoreInfo.Text = MyRel.ToDescription()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Bound to cmdEdit2 and works on the selected row of the update grid.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles cmdEdit2.Click
        Dim RelationShipKey As String = dvUpdate.CurrentRow.Cells(0).Value
        Dim MyForm1 As New frmRelationshipEdit()
        MyForm1.LoadRelationship(RelationShipKey)
        ' Modal, so the steps below run only after the edit dialog has closed.
        MyForm1.ShowDialog()
        MyForm1.Dispose()
        'Now try to activate this final update
        Try
            Dim MyRelationShip As New ceRelationShip(RelationShipKey)
            ' The key is re-read after editing so the saved changes are applied to the target. If
            ' that fails, the handler exits without refreshing the grids.
            MyRelationShip.UpdateTarget()
        Catch ex As Exception
            Exit Sub
        End Try

        FillForm(SavedAcadReference)

    End Sub

    ''' <summary>
    ''' Same flow as the cmdEdit2 handler, but for the selected row of the reference grid.
    ''' </summary>
    Private Sub cmdEdit1_Click(sender As Object, e As EventArgs) Handles cmdEdit1.Click
        Dim RelationShipKey As String = dvReference.CurrentRow.Cells(0).Value
        Dim MyForm1 As New frmRelationshipEdit()
        MyForm1.LoadRelationship(RelationShipKey)
        MyForm1.ShowDialog()
        MyForm1.Dispose()
        'Now try to activate this final update
        Try
            Dim MyRelationShip As New ceRelationShip(RelationShipKey)
            MyRelationShip.UpdateTarget()
        Catch ex As Exception
            Exit Sub
        End Try

        FillForm(SavedAcadReference)

    End Sub

    ''' <summary>
    ''' Nothing runs on load; the grids are populated only through FillForm.
    ''' </summary>
    Private Sub frmRelationshipDiagnose_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class
