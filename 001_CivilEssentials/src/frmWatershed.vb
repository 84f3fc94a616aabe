' A Windows Forms dialog lets the user browse watersheds and tie each one to a surface. The
' constructor binds the surface list and fills the watershed combo box. Selecting the first
' watershed there fires the selection handler, which sets CurrentWatershed and builds a
' three-level tree of watershed, subareas and flowpaths. Picking a tree node fills the attribute
' list view from the matching object, and choosing a surface writes its ObjId into
' CurrentWatershed. Buttons pass CurrentWatershed to WatershedAreaDelineation helpers for picking
' a surface, selecting polylines and zooming.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmWatershed

    ''' <summary>
    ''' Stays Nothing when the watershed list is empty; the pick, select polyline and zoom buttons
    ''' then do nothing.
    ''' </summary>
    Public Property CurrentWatershed As Watershed


    ''' <summary>
    ''' Both lists are only read. The surface list becomes the combo box DataSource, and the
    ''' watersheds are copied in as items in list order. Setting DataSource raises the surface
    ''' handler before any watershed is current. Selecting watershed index 0 afterwards runs the
    ''' tree build.
    ''' </summary>
    Public Sub New(ByRef surfList As List(Of AcadListItem), ByRef wtrshdList As List(Of Watershed))

        ' This call is required by the designer.
        InitializeComponent()
        ComboBoxSurfaceList.DataSource = surfList
        For Each watershed In wtrshdList
            ComboBoxWatersheds.Items.Add(watershed)
        Next
        If ComboBoxWatersheds.Items.Count > 0 Then
            ComboBoxWatersheds.SelectedIndex = 0
        End If

    End Sub

    Private Sub ComboBoxWatersheds_SelectedIndexChanged(
           ByVal sender As System.Object, ByVal e As System.EventArgs) _
           Handles ComboBoxWatersheds.SelectedIndexChanged
        ' The tree is rebuilt only when an item is selected and its ToString text differs from
        ' CurrentWatershed.Name. Reselecting the same watershed therefore leaves the tree and the
        ' attribute list as they were.
        If ComboBoxWatersheds.SelectedIndex >= 0 AndAlso
            ((CurrentWatershed Is Nothing) OrElse
            Not (CurrentWatershed.Name = ComboBoxWatersheds.SelectedItem.ToString())) Then
            CurrentWatershed = ComboBoxWatersheds.SelectedItem
            TreeViewWatersheds.Nodes.Clear()
            Dim watershedNode = New TreeNode(CurrentWatershed.Name)
            TreeViewWatersheds.Nodes.Add(watershedNode)
            For Each sa In CurrentWatershed.GetSubAreas()
                Dim subareaNode = New TreeNode(sa.Name)
                For Each fp In sa.Flowpaths
                    Dim flowpathNode = New TreeNode(fp.Name)
                    subareaNode.Nodes.Add(flowpathNode)
                Next
                ' Subareas always go under the single root at index 0, and flowpaths under their
                ' subarea, which gives AfterSelect the depths it tests.
                TreeViewWatersheds.Nodes(0).Nodes.Add(subareaNode)
            Next
        End If
    End Sub

    Private Sub TreeViewWatersheds_AfterSelect _
        (ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) _
        Handles TreeViewWatersheds.AfterSelect
        Dim node = e.Node
        ' Position picks the source. The root is matched by FullPath, a node whose parent text
        ' equals the watershed name is treated as a subarea, and any other node is looked up as a
        ' flowpath. Both lookups go by node text alone.
        If TreeViewWatersheds.Nodes(0).FullPath = node.FullPath Then
            AddAttributes(CurrentWatershed.GetAttributes)
        Else
            If node.Parent.Text = CurrentWatershed.Name Then
                Dim sa As SubArea = CurrentWatershed.GetSubareaByName(node.Text)
                AddAttributes(sa.GetAttributes)
            Else
                Dim fp As Flowpath = CurrentWatershed.GetFlowPathByName(node.Text)
                AddAttributes(fp.GetAttributes)
            End If
        End If
    End Sub

    Private Sub AddAttributes(atts As List(Of WatershedAttribute))
        ' Clearing first means each selection shows only that object's attributes, one row per
        ' attribute in list order, with name, value and unit columns.
        ListViewAttributeInformation.Items.Clear()
        For Each att In atts
            Dim item As New ListViewItem(att.Name)
            item.SubItems.Add(att.Value)
            item.SubItems.Add(att.Unit)
            ListViewAttributeInformation.Items.Add(item)
        Next
    End Sub

    Private Sub ComboBoxSurfaceList_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles ComboBoxSurfaceList.SelectedIndexChanged
        ' Binding the list in the constructor selects index 0 before CurrentWatershed is set.
        ' Testing for a watershed keeps that event away from it, so any entry may write
        ' SurfObjId once a watershed is selected.
        If ComboBoxSurfaceList.SelectedIndex >= 0 AndAlso CurrentWatershed IsNot Nothing Then
            CurrentWatershed.SurfObjId = TryCast(ComboBoxSurfaceList.SelectedItem, AcadListItem).ObjId
        End If
    End Sub

    Private Sub ButtonSurfacePick_Click(sender As Object, e As EventArgs) Handles ButtonSurfacePick.Click
        If CurrentWatershed Is Nothing Then Exit Sub
        WatershedAreaDelineation.GetSurfaceFromUser(CurrentWatershed)
        ' After the pick, the surface list is searched for an exact match of the display text with
        ' SurfaceName. On a match, setting SelectedIndex raises the surface handler, which writes
        ' that entry's ObjId back to CurrentWatershed. With no match (-1), the combo box keeps its
        ' earlier selection.
        Dim i = ComboBoxSurfaceList.FindStringExact(CurrentWatershed.SurfaceName)
        If i > -1 Then
            ComboBoxSurfaceList.SelectedIndex = i
        End If
    End Sub

    Private Sub ButtonWatershedSelectPolyline_Click(sender As Object, e As EventArgs) Handles ButtonWatershedSelectPolyline.Click
        If CurrentWatershed Is Nothing Then Exit Sub
        ' The returned id goes straight to AddSubAreaByPolyline. The tree is not refreshed here,
        ' since it is rebuilt only when a watershed with a different name is selected.
        Dim pid As ObjectId = WatershedAreaDelineation.GetPolylineFromUser("Select Sub Watershed Polyline: ")
        CurrentWatershed.AddSubAreaByPolyline(pid)
    End Sub

    Private Sub ButtonFlowPathSelect_Click(sender As Object, e As EventArgs) Handles ButtonFlowPathSelect.Click
        Dim pid As ObjectId = WatershedAreaDelineation.GetPolylineFromUser("Select Flowpath Polyline: ")
    End Sub

    Private Sub ButtonWatershedZoomTo_Click(sender As Object, e As EventArgs) Handles ButtonWatershedZoomTo.Click
        If CurrentWatershed Is Nothing Then Exit Sub
        CurrentWatershed.ZoomTo()
    End Sub

    Private Sub ButtonSubWatershedAttributes_Click(sender As Object, e As EventArgs) Handles ButtonSubWatershedAttributes.Click
    End Sub

    Private Sub ButtonFlowPathAttributes_Click(sender As Object, e As EventArgs) Handles ButtonFlowPathAttributes.Click
    End Sub

    Private Sub ButtonFlowPathSplit_Click(sender As Object, e As EventArgs) Handles ButtonFlowPathSplit.Click

    End Sub

    Private Sub ButtonFlowPathJoin_Click(sender As Object, e As EventArgs) Handles ButtonFlowPathJoin.Click

    End Sub

    Private Sub ButtonDigitizeFlowPath_Click(sender As Object, e As EventArgs) Handles ButtonDigitizeFlowPath.Click

    End Sub

    Private Sub ButtonWatershedDigitize_Click(sender As Object, e As EventArgs) Handles ButtonWatershedDigitize.Click

    End Sub

    Private Sub ButtonWatershedCreate_Click(sender As Object, e As EventArgs) Handles ButtonWatershedCreate.Click
        Dim newWatershed As New Watershed()
    End Sub

    Private Sub ButtonEraseWatershed_Click(sender As Object, e As EventArgs) Handles ButtonEraseWatershed.Click
    End Sub

    Private Sub ButtonImportAttributes_Click(sender As Object, e As EventArgs) Handles ButtonImportAttributes.Click
    End Sub

    Private Sub ButtonExportAttributes_Click(sender As Object, e As EventArgs) Handles ButtonExportAttributes.Click
    End Sub
End Class
