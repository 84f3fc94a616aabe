Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
''' <summary>
''' Dialog over one watershed at a time; CurrentWatershed stays Nothing until a watershed is
''' selected in the combo box.
''' </summary>
Public Class frmWatershed

    ''' <summary>
    ''' The current watershed being worked on
    ''' </summary>
    Public Property CurrentWatershed As Watershed

    ''' <summary>
    ''' New Form
    ''' </summary>
    ''' <param name="surfList">The list of surfaces in the drawing</param>
    ''' <param name="wtrshdList">The list of watersheds in the drawing</param>
    Public Sub New(ByRef surfList As System.Collections.Generic.List(Of AcadListItem), ByRef wtrshdList As System.Collections.Generic.List(Of Watershed))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ComboBoxSurfaceList.DataSource = surfList
        ' Items are Watershed objects, so the combo box displays each one's ToString text and
        ' hands back the object itself.
        For Each w As Watershed In wtrshdList
            Me.ComboBoxWatersheds.Items.Add(w)
        Next
        If Me.ComboBoxWatersheds.Items.Count > 0 Then
            ' Setting the index raises SelectedIndexChanged, which makes the first watershed
            ' current and builds its tree.
            Me.ComboBoxWatersheds.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' For when the watershed is chosen from the combobox
    ''' Will update the current watershed and update the treeview
    ''' </summary>
    ''' <param name="sender">unused</param>
    ''' <param name="e">unused</param>
    Private Sub ComboBoxWatersheds_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxWatersheds.SelectedIndexChanged
        ' Option Compare Text makes this name test case-insensitive, so choosing a watershed whose
        ' name matches the current one only by case does not rebuild the tree.
        If ComboBoxWatersheds.SelectedIndex >= 0 AndAlso (Me.CurrentWatershed Is Nothing OrElse Not CurrentWatershed.Name = ComboBoxWatersheds.SelectedItem.ToString) Then
            Me.CurrentWatershed = ComboBoxWatersheds.SelectedItem
            'update the information that is shown based on the current watershed
            TreeViewWatersheds.Nodes.Clear()
            ' Tree depth carries meaning: root is the watershed, level one holds sub areas, level
            ' two holds flow paths. AfterSelect depends on this layout.
            Dim root As New TreeNode(Me.CurrentWatershed.Name)
            TreeViewWatersheds.Nodes.Add(root)
            For Each ss As SubArea In Me.CurrentWatershed.GetSubAreas
                Dim sub_node As New TreeNode(ss.Name)
                For Each f As Flowpath In ss.Flowpaths
                    sub_node.Nodes.Add(New TreeNode(f.Name))
                Next
                TreeViewWatersheds.Nodes(0).Nodes.Add(sub_node)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The tree view allows the user to see information of the watershed in a tree view
    ''' a root node is the watershed, then under that are all the sub watersheds,
    ''' under those are the flow paths belonging to each sub watershed
    ''' </summary>
    ''' <param name="sender">unused</param>
    ''' <param name="e">unused</param>
    Private Sub TreeViewWatersheds_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewWatersheds.AfterSelect
        Dim nd As TreeNode = e.Node

        ' The node level comes from matching node text, because no object references are stored on
        ' the nodes.
        If TreeViewWatersheds.Nodes(0).FullPath = nd.FullPath Then
            Me.AddAttributes(Me.CurrentWatershed.GetAttributes())
        ElseIf nd.Parent.Text = Me.CurrentWatershed.Name Then
            Dim anArea As SubArea = Me.CurrentWatershed.GetSubareaByName(nd.Text)
            Me.AddAttributes(anArea.GetAttributes)
        Else
            ' Flow paths are looked up by name across the whole watershed, not within the parent
            ' sub area.
            Dim aFlowPath As Flowpath = Me.CurrentWatershed.GetFlowPathByName(nd.Text)
            Me.AddAttributes(aFlowPath.GetAttributes)
        End If
    End Sub

    ''' <summary>
    ''' Adds the given attributes to the list view
    ''' </summary>
    ''' <param name="atts">The attributes to be added</param>
    Private Sub AddAttributes(ByVal atts As System.Collections.Generic.List(Of WatershedAttribute))
        ' Cleared first so the list shows only the attributes of the node just selected.
        Me.ListViewAttributeInformation.Items.Clear()
        For Each att As WatershedAttribute In atts
            Dim listViewItem As New System.Windows.Forms.ListViewItem
            listViewItem.Text = att.Name
            ' Subitems must be added in the same order as the Value and Units column headers.
            listViewItem.SubItems.Add(att.Value)
            listViewItem.SubItems.Add(att.Unit)
            Me.ListViewAttributeInformation.Items.Add(listViewItem)
        Next
    End Sub


    ''' <summary>
    ''' When the surface in the combobox selection changes, the current watershed is updated
    ''' </summary>
    ''' <param name="sender">unused</param>
    ''' <param name="e">unused</param>
    Private Sub ComboBoxSurfaceList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSurfaceList.SelectedIndexChanged
        ' Nothing is written while no watershed is current, as when binding the DataSource in the
        ' constructor selects index 0.
        If Me.ComboBoxSurfaceList.SelectedIndex >= 0 AndAlso Me.CurrentWatershed IsNot Nothing Then
            Me.CurrentWatershed.SurfObjId = TryCast(Me.ComboBoxSurfaceList.SelectedItem, AcadListItem).ObjId
        End If
    End Sub

    ''' <summary>
    ''' prompt the user in the AutoCAD editor to select a surface
    ''' </summary>
    ''' <param name="sender">unused</param>
    ''' <param name="e">unused</param>
    Private Sub ButtonSurfacePick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSurfacePick.Click
        If Me.CurrentWatershed Is Nothing Then Exit Sub
        Call WatershedAreaDelineation.GetSurfaceFromUser(Me.CurrentWatershed)
        ' FindStringExact ignores case; if no match is found, the combo box keeps its old
        ' selection.
        Dim indIfItem As Integer = Me.ComboBoxSurfaceList.FindStringExact(Me.CurrentWatershed.SurfaceName)
        If indIfItem > -1 Then
            ' This raises SurfaceList SelectedIndexChanged, which writes the surface id again from
            ' the list item.
            Me.ComboBoxSurfaceList.SelectedIndex = indIfItem
        End If
    End Sub

    ''' <summary>
    ''' Allows the user to graphically select the Subwatershed Boundary Polyline
    ''' </summary>
    ''' <param name="sender">unused</param>
    ''' <param name="e">unused</param>
    Private Sub ButtonWatershedSelectPolyline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonWatershedSelectPolyline.Click
        If Me.CurrentWatershed Is Nothing Then Exit Sub
        Dim anId As Object = WatershedAreaDelineation.GetPolylineFromUser("Select Sub Watershed Polyline: ")
        Me.CurrentWatershed.AddSubAreaByPolyline(anId)
    End Sub

    ''' <summary>
    ''' Allows the user to select a polyline graphically representing the flow path
    ''' </summary>
    ''' <param name="sender">unused</param>
    ''' <param name="e">unused</param>
    Private Sub ButtonFlowPathSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFlowPathSelect.Click
        Dim anId As Object = WatershedAreaDelineation.GetPolylineFromUser("Select Flowpath Polyline: ")
    End Sub

    ''' <summary>
    ''' Zooms the autocad editor graphics screen to the current watershed boundary
    ''' </summary>
    ''' <param name="sender">unused</param>
    ''' <param name="e">unused</param>
    Private Sub ButtonWatershedZoomTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonWatershedZoomTo.Click
        If Me.CurrentWatershed Is Nothing Then Exit Sub
        Me.CurrentWatershed.ZoomTo()
    End Sub

    Private Sub ButtonSubWatershedAttributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSubWatershedAttributes.Click

    End Sub

    Private Sub ButtonFlowPathAttributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFlowPathAttributes.Click

    End Sub

    Private Sub ButtonFlowPathSplit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFlowPathSplit.Click

    End Sub

    Private Sub ButtonFlowPathJoin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFlowPathJoin.Click

    End Sub

    Private Sub ButtonDigitizeFlowPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDigitizeFlowPath.Click

    End Sub

    Private Sub ButtonWatershedDigitize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonWatershedDigitize.Click

    End Sub

    Private Sub ButtonWatershedCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonWatershedCreate.Click
        Dim nw As New Watershed

    End Sub

    Private Sub ButtonEraseWatershed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEraseWatershed.Click

    End Sub

    Private Sub ButtonImportAttributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImportAttributes.Click

    End Sub

    Private Sub ButtonExportAttributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExportAttributes.Click

    End Sub

End Class
