' Lets the user browse watersheds and attach surfaces and polylines to them inside AutoCAD. The
' constructor fills both combo boxes and selects the first watershed, and that selection sets
' CurrentWatershed and rebuilds the tree with the watershed at the root, its sub-areas as children
' and their flowpaths as grandchildren. Selecting a tree node looks the matching object up by name
' and lists its attributes. The surface and polyline buttons hand CurrentWatershed to
' WatershedAreaDelineation for interactive picks. Handlers that touch CurrentWatershed rely on a
' watershed having been selected first.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmWatershed
    ''' <summary>
    ''' Stays Nothing until a watershed is selected in the combo box; the pick, select polyline and
    ''' zoom buttons then do nothing.
    ''' </summary>
    Property CurrentWatershed As Watershed
    ''' <summary>
    ''' The surface list is bound as the data source, but watersheds are added to the combo box one
    ''' by one, so later changes to wtrshdList are not reflected in it.
    ''' </summary>
    Sub New(ByRef surfList As List(Of AcadListItem), _
            ByRef wtrshdList As List(Of Watershed))
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ComboBoxSurfaceList.DataSource = surfList
        For Each ws As Watershed In wtrshdList
            ComboBoxWatersheds.Items.Add(ws)
        Next
        ' Setting the index raises SelectedIndexChanged, which sets CurrentWatershed and builds
        ' the tree; with no watersheds, nothing is selected.
        If ComboBoxWatersheds.Items.Count > 0 Then ComboBoxWatersheds.SelectedIndex = 0
    End Sub

    Private Sub ComboBoxWatersheds_SelectedIndexChanged(ByVal sender As System.Object, _
                                                        ByVal e As System.EventArgs) _
                                                        Handles ComboBoxWatersheds.SelectedIndexChanged
        ' An index of -1 means the selection was cleared, and the current tree is kept.
        If ComboBoxWatersheds.SelectedIndex < 0 Then Exit Sub

        ' Items are matched by their ToString text against the current Name, so reselecting the
        ' watershed already shown skips the rebuild.
        If CurrentWatershed Is Nothing OrElse CurrentWatershed.Name <> _
            ComboBoxWatersheds.SelectedItem.ToString() Then

            ' SelectedItem is typed Object and is narrowed to Watershed implicitly.
            CurrentWatershed = ComboBoxWatersheds.SelectedItem
            TreeViewWatersheds.Nodes.Clear()
            Dim trnWtrshd As New TreeNode(CurrentWatershed.Name)
            TreeViewWatersheds.Nodes.Add(trnWtrshd)
            For Each s As SubArea In CurrentWatershed.GetSubAreas()
                Dim trn As New TreeNode(s.Name)
                For Each fp As Flowpath In s.Flowpaths
                    trn.Nodes.Add(New TreeNode(fp.Name))
                Next
                ' Nodes(0) is the root added just above, so each sub-area lands one level below
                ' it.
                TreeViewWatersheds.Nodes(0).Nodes.Add(trn)
            Next
        End If
    End Sub

    Private Sub TreeViewWatersheds_AfterSelect(ByVal sender As System.Object, _
                                               ByVal e As System.Windows.Forms.TreeViewEventArgs) _
                                               Handles TreeViewWatersheds.AfterSelect
        Dim trn As TreeNode = e.Node
        ' The root is recognised by its full path, so the whole watershed's attributes are shown.
        If TreeViewWatersheds.Nodes(0).FullPath = trn.FullPath Then
            AddAttributes(CurrentWatershed.GetAttributes())
        Else
            ' A sub-area node's parent is the root, whose text is the watershed name; any other
            ' parent means the node is a flowpath under a sub-area.
            Dim parentStr As String = trn.Parent.Text
            If parentStr = CurrentWatershed.Name Then
                Dim sub1 As SubArea = CurrentWatershed.GetSubareaByName(trn.Text)
                AddAttributes(sub1.GetAttributes())
            Else
                ' The flowpath is looked up by name across the whole watershed, not only within
                ' the parent sub-area.
                Dim flw As Flowpath = CurrentWatershed.GetFlowPathByName(trn.Text)
                AddAttributes(flw.GetAttributes())
            End If
        End If
    End Sub

    ''' <summary>
    ''' The list is cleared first, so it shows only the latest selection, one row per attribute with
    ''' columns name, value and unit.
    ''' </summary>
    Private Sub AddAttributes(ByVal atts As List(Of WatershedAttribute))
        ListViewAttributeInformation.Items.Clear()
        For Each att In atts
            Dim lvi As New ListViewItem(att.Name)
            lvi.SubItems.Add(att.Value)
            lvi.SubItems.Add(att.Unit)
            ListViewAttributeInformation.Items.Add(lvi)
        Next
    End Sub

    Private Sub ComboBoxSurfaceList_SelectedIndexChanged(ByVal sender As System.Object, _
                                                         ByVal e As System.EventArgs) _
                                                         Handles ComboBoxSurfaceList.SelectedIndexChanged
        ' Stores the chosen surface's object id on the current watershed; it is skipped before any
        ' watershed is selected.
        If ComboBoxSurfaceList.SelectedIndex >= 0 AndAlso CurrentWatershed IsNot Nothing Then _
            CurrentWatershed.SurfObjId = (TryCast(ComboBoxSurfaceList.SelectedItem, AcadListItem)).ObjId
    End Sub

    Private Sub ButtonSurfacePick_Click(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) _
                                        Handles ButtonSurfacePick.Click
        If CurrentWatershed Is Nothing Then Exit Sub
        ' The user picks a surface in the drawing, and the result is stored on CurrentWatershed.
        WatershedAreaDelineation.GetSurfaceFromUser(CurrentWatershed)
        ' Matches the picked surface's name exactly. When found, setting the index raises the
        ' surface handler, which writes SurfObjId again from the list item; otherwise the combo
        ' box keeps its previous selection.
        Dim srchIndex As Integer = ComboBoxSurfaceList.FindStringExact(CurrentWatershed.SurfaceName)
        If srchIndex > -1 Then ComboBoxSurfaceList.SelectedIndex = srchIndex
    End Sub

    Private Sub ButtonWatershedSelectPolyline_Click(ByVal sender As System.Object, _
                                                    ByVal e As System.EventArgs) _
                                                    Handles ButtonWatershedSelectPolyline.Click
        If CurrentWatershed Is Nothing Then Exit Sub
        ' The id of the picked polyline comes back as an Object and is passed straight to the
        ' watershed to create a sub-area.
        Dim plId As Object = WatershedAreaDelineation.GetPolylineFromUser("Select Sub Watershed Polyline: ")
        CurrentWatershed.AddSubAreaByPolyline(plId)
    End Sub

    Private Sub ButtonFlowPathSelect_Click(ByVal sender As System.Object, _
                                           ByVal e As System.EventArgs) _
                                           Handles ButtonFlowPathSelect.Click
        ' Prompts the user in AutoCAD to pick a polyline, using the given prompt text.
        Dim fpId As Object = WatershedAreaDelineation.GetPolylineFromUser("Select Flowpath Polyline: ")
    End Sub

    Private Sub ButtonWatershedZoomTo_Click(ByVal sender As System.Object, _
                                            ByVal e As System.EventArgs) _
                                            Handles ButtonWatershedZoomTo.Click
        ' Uses the same guard as the other watershed buttons, since ZoomTo needs a selected
        ' watershed.
        If CurrentWatershed Is Nothing Then Exit Sub
        CurrentWatershed.ZoomTo()
    End Sub

    Private Sub ButtonSubWatershedAttributes_Click(ByVal sender As System.Object, _
                                                   ByVal e As System.EventArgs) _
                                                   Handles ButtonSubWatershedAttributes.Click

    End Sub

    Private Sub ButtonFlowPathAttributes_Click(ByVal sender As System.Object, _
                                               ByVal e As System.EventArgs) _
                                               Handles ButtonFlowPathAttributes.Click

    End Sub

    Private Sub ButtonFlowPathSplit_Click(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) _
                                          Handles ButtonFlowPathSplit.Click

    End Sub

    Private Sub ButtonFlowPathJoin_Click(ByVal sender As System.Object, _
                                         ByVal e As System.EventArgs) _
                                         Handles ButtonFlowPathJoin.Click

    End Sub

    Private Sub ButtonDigitizeFlowPath_Click(ByVal sender As System.Object, _
                                             ByVal e As System.EventArgs) _
                                             Handles ButtonDigitizeFlowPath.Click

    End Sub

    Private Sub ButtonWatershedDigitize_Click(ByVal sender As System.Object, _
                                              ByVal e As System.EventArgs) _
                                              Handles ButtonWatershedDigitize.Click

    End Sub

    Private Sub ButtonWatershedCreate_Click(ByVal sender As System.Object, _
                                            ByVal e As System.EventArgs) _
                                            Handles ButtonWatershedCreate.Click
        Dim newWatershed As New Watershed()
    End Sub

    Private Sub ButtonEraseWatershed_Click(ByVal sender As System.Object, _
                                           ByVal e As System.EventArgs) _
                                           Handles ButtonEraseWatershed.Click

    End Sub

    Private Sub ButtonImportAttributes_Click(ByVal sender As System.Object, _
                                             ByVal e As System.EventArgs) _
                                             Handles ButtonImportAttributes.Click

    End Sub

    Private Sub ButtonExportAttributes_Click(ByVal sender As System.Object, _
                                             ByVal e As System.EventArgs) _
                                             Handles ButtonExportAttributes.Click

    End Sub


End Class
