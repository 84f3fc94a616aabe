' Modal form that lists the drawing's surfaces and records the chosen one's object id for the
' caller. On load it fills a one-column, ascending list whose items carry each surface's ObjectId
' in their Tag. Selecting an item copies that id into SurfObjId. The OK and Pick buttons only hide
' the form, leaving SurfObjId for the caller to read.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Public Class frmSurf
    Public SurfObjId As ObjectId
    Private Sub cmdPick_Click(sender As Object, e As EventArgs) Handles cmdPick.Click
        Me.Hide()
        Me.Visible = False
    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
        If ListView1.SelectedItems.Count > 0 Then
            ' Only the first selected item counts, and clearing the selection keeps the last id.
            SurfObjId = CType(ListView1.SelectedItems.Item(0).Tag, ObjectId)
        End If
    End Sub

    Private Sub frmSurf_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim surfList As List(Of AcadListItem) = CivilDocumentExtensions.GetSurfacesList(CivilApplication.ActiveDocument)

        With ListView1
            .Clear()
            .View = View.Details
            .HeaderStyle = ColumnHeaderStyle.None
            .Columns.Add("S", 100)
            .LabelEdit = True
            .FullRowSelect = True
            .Sorting = SortOrder.Ascending

            For Each item In surfList
                Dim lvItem As ListViewItem = ListView1.Items.Add(item.ToString)
                lvItem.Tag = item.ObjId
            Next
        End With
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Me.Hide()
        Me.Visible = False
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs)
        Me.Hide()
        Me.Visible = False
    End Sub
End Class
