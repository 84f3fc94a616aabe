' Shows, for one drawing entity, the relationship keys stored under its handle in the ceReference
' and ceUpdate dictionaries, one grid each, and lets the user inspect, edit or delete them.
' FillForm must run first: it saves the entity reference that the edit handlers pass back to
' FillForm to reload both grids after a change. Each grid row keeps the raw key in column 0, and
' every button handler rebuilds a ceRelationShip from the selected row's key, treating any
' exception from that as a broken relationship. The form hides rather than closes, leaving
' PickMore set to say whether Pick or Close ended it.
Imports Autodesk.AutoCAD.DatabaseServices
Public Class frmRelationshipDiagnose
    ''' <summary>
    ''' True only after Pick is clicked; FillForm and Close reset it to False.
    ''' </summary>
    Public PickMore As Boolean
    ''' <summary>
    ''' Kept by FillForm so the edit handlers can refill the grids for the same entity.
    ''' </summary>
    Dim SavedAcadReference As Autodesk.AutoCAD.Interop.Common.AcadEntity

    Public Sub FillForm(ByRef MyAcadObj As Autodesk.AutoCAD.Interop.Common.AcadEntity)
        SavedAcadReference = MyAcadObj
        ' If reading the object name fails, the label keeps whatever text it had.
        Try
            lblEntityName.Text = MyAcadObj.ObjectName
        Catch
        End Try
        ' The handle is the lookup key for both dictionaries read below.
        Dim Handle As String = MyAcadObj.Handle

        '------------------- Add References and Updaters ---------
        'REFERENCES SECTION
        '   WE WANT THIS OBJECT
        '       "RelationshipKey", "Relationship TO"
        Dim ArrayValue As String
        Dim myCERS As ceRelationShip
        Dim myBuffer As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim i As Integer
        myBuffer = Util.Read_From_Dictionary("ceReference", Handle)
        ' Both grids are cleared up front, so an entity with no stored buffer shows empty grids
        ' rather than stale rows.
        dvReference.Rows.Clear()
        dvUpdate.Rows.Clear()

        If Not myBuffer Is Nothing Then
            ' Each buffer value becomes one row: column 0 always gets the raw key, and column 2
            ' gets the relationship's text or the broken message if construction throws. A buffer
            ' of three values adds three rows even if all three keys fail.
            For i = 0 To myBuffer.AsArray.GetUpperBound(0)
                ArrayValue = CStr(myBuffer.AsArray(i).Value)
                Dim Row As Integer = dvReference.Rows.Add()
                Try
                    myCERS = New ceRelationShip(ArrayValue)
                    dvReference.Rows(Row).Cells(0).Value = ArrayValue
                    dvReference.Rows(Row).Cells(2).Value = myCERS.ToString
                Catch ex As Exception
                    dvReference.Rows(Row).Cells(0).Value = ArrayValue
                    dvReference.Rows(Row).Cells(2).Value = "Invalid Relationship - relationship is broken"
                End Try
            Next
            myBuffer.Dispose()
        End If
        'UPDATES SECTION
        '   WE WANT THIS OBJECT
        '       "RelationshipKey","TO"
        myBuffer = Util.Read_From_Dictionary("ceUpdate", Handle)
        ' Same pattern as the reference section, filling the update grid.
        If Not myBuffer Is Nothing Then
            For i = 0 To myBuffer.AsArray.GetUpperBound(0)
                ArrayValue = CStr(myBuffer.AsArray(i).Value)
                Dim Row As Integer = dvUpdate.Rows.Add()
                Try
                    myCERS = New ceRelationShip(ArrayValue)
                    dvUpdate.Rows(Row).Cells(0).Value = ArrayValue
                    dvUpdate.Rows(Row).Cells(2).Value = myCERS.ToString
                Catch ex As Exception
                    dvUpdate.Rows(Row).Cells(0).Value = ArrayValue
                    dvUpdate.Rows(Row).Cells(2).Value = "Invalid Relationship - relationship is broken"
                End Try
            Next
            myBuffer.Dispose()
        End If

        PickMore = False
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        PickMore = False
        Me.Hide()
    End Sub

    Private Sub cmdPick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPick.Click
        PickMore = True
        Me.Hide()
    End Sub


    Private Sub cmdDeleteReference_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteReference.Click
        ' The relationship is deleted before its row is removed; if building or deleting throws,
        ' the row stays and no message is shown.
        Dim myKey As String = CStr(dvReference.CurrentRow.Cells(0).Value)
        Try
            Dim myCERS As New ceRelationShip(myKey)
            myCERS.Delete()
            dvReference.Rows.Remove(dvReference.CurrentRow)

        Catch ex As Exception
        End Try

    End Sub

    Private Sub cmdDeleteUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteUpdate.Click
        ' Same delete order and silent failure as for references, on the update grid.
        Dim myKey As String = CStr(dvUpdate.CurrentRow.Cells(0).Value)
        Try
            Dim myCERS As New ceRelationShip(myKey)
            myCERS.Delete()
            dvUpdate.Rows.Remove(dvUpdate.CurrentRow)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdMoreInfo1_Click(sender As Object, e As EventArgs) Handles cmdMoreInfo1.Click
        ' Toggles the details box for the selected reference row. While it is shown, the other
        ' More Info button and both delete buttons are disabled, so only this button can hide it
        ' again.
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
            Dim myKey As String = CStr(dvReference.CurrentRow.Cells(0).Value)
            Dim myCERS As ceRelationShip = Nothing
            Try
                myCERS = New ceRelationShip(myKey)
                txtMoreInfo.Text = myCERS.ToDescription
            Catch ex As Exception
                txtMoreInfo.Text = "Invalid Relationship - relationship is broken"
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Mirror of cmdMoreInfo1_Click for the selected update row.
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
            Dim myKey As String = CStr(dvUpdate.CurrentRow.Cells(0).Value)
            Dim myCERS As ceRelationShip = Nothing
            Try
                myCERS = New ceRelationShip(myKey)
                txtMoreInfo.Text = myCERS.ToDescription
            Catch ex As Exception
                txtMoreInfo.Text = "Invalid Relationship - relationship is broken"
            End Try
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles cmdEdit2.Click
        Dim myKey As String = CStr(dvUpdate.CurrentRow.Cells(0).Value)

        ' The edit dialog is modal, so the steps below run only after it closes.
        Dim myForm As New frmRelationshipEdit
        myForm.LoadRelationship(myKey)

        myForm.ShowDialog()

        myForm.Dispose()

        ' The relationship is rebuilt from the same key and its target updated; if that throws,
        ' the grids are not refreshed.
        Try
            Dim myCERS As New ceRelationShip(myKey)
            'Set Target from Values
            myCERS.UpdateTarget()
        Catch ex As Exception
            Exit Sub
        End Try

        ' Reloads both grids for the saved entity, which also resets PickMore to False.
        FillForm(SavedAcadReference)
    End Sub

    Private Sub cmdEdit1_Click(sender As Object, e As EventArgs) Handles cmdEdit1.Click
        ' Same flow as the update-row edit, using the selected reference row.
        Dim myKey As String = CStr(dvReference.CurrentRow.Cells(0).Value)

        Dim myForm As New frmRelationshipEdit
        myForm.LoadRelationship(myKey)

        myForm.ShowDialog()

        myForm.Dispose()

        Try
            Dim myCERS As New ceRelationShip(myKey)
            'Set Target from Values
            myCERS.UpdateTarget()
        Catch ex As Exception
            Exit Sub
        End Try

        FillForm(SavedAcadReference)
    End Sub

    Private Sub frmRelationshipDiagnose_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class
