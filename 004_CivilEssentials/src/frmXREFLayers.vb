''' <summary>
''' Dialog that lists XREF layers whose color or linetype differs from the matching layer, depending
''' on which radio button is checked, and passes the user's selected rows to XREFLayer.UpdateLayers.
''' The constructor keeps the caller's list, Shown fills the view, and each radio change rebuilds
''' it. After an update the list view is rebuilt from the same list.
''' </summary>
Public Class frmXREFLayers
	Private Property LayInfoList As List(Of XREFLayerItem)
	Sub New(ByRef layerInfoList As List(Of XREFLayerItem), helpTopicToUse As String)
		' This call is required by the designer.
		InitializeComponent()
		Me.LayInfoList = layerInfoList
		Me.ListViewLayers.View = View.Details
		Me.helpTopic = helpTopicToUse
	End Sub

	Private Sub UpdateColorList()
		' The update runs only while this radio is checked, so the handler does nothing for the
		' button being unchecked.
		If Me.LayInfoList IsNot Nothing And Me.rb_Color.Checked = True Then
			Dim entries = LayInfoList.Where(Function(l) Not l.ColorMatches).Select(Function(l) l).ToList
			Me.ListViewLayers.Items.Clear()
			For Each entry In entries
				' Column order is XREF layer name, then the layer's color and the XREF color.
				Dim addedItem As New ListViewItem(entry.LayerNameXREF, 0)
				addedItem.SubItems.Add(entry.ColorLayer.ColorNameForDisplay)
				addedItem.SubItems.Add(entry.ColorLayerXREF.ColorNameForDisplay)
				Me.ListViewLayers.Items.Add(addedItem)
			Next
		End If
	End Sub
	Private Sub rb_Color_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_Color.CheckedChanged
		UpdateColorList()
	End Sub
	Private Sub UpdateLineTypeList()
		If Me.LayInfoList IsNot Nothing And Me.rb_Linetype.Checked = True Then
			Dim entries = LayInfoList.Where(Function(l) Not l.LinetypeMatches).Select(Function(l) l).ToList
			Me.ListViewLayers.Items.Clear()
			For Each entry In entries
				Dim addedItem As New ListViewItem(entry.LayerNameXREF, 0)
				addedItem.SubItems.Add(entry.LinetypeName)
				addedItem.SubItems.Add(entry.LinetypeNameXREF)
				Me.ListViewLayers.Items.Add(addedItem)
			Next
		End If
	End Sub
	Private Sub rb_Linetype_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_Linetype.CheckedChanged
		UpdateLineTypeList()
	End Sub

	Private Sub cmdOk_Click(sender As System.Object, e As System.EventArgs)
	End Sub

	Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
	End Sub

	Private Sub ButtonReset_Click(sender As System.Object, e As System.EventArgs) Handles ButtonReset.Click
		' Rows are matched back to entries by their first column text, so every entry sharing a
		' selected XREF layer name is included.
		Dim selectedLayerNamesXREF = Me.ListViewLayers.SelectedItems.Cast(Of Object).Select(Function(i) (TryCast(i, ListViewItem).SubItems(0).Text)).ToList
		Dim layerListNew = LayInfoList.Where(Function(l) selectedLayerNamesXREF.Contains(l.LayerNameXREF)).Select(Function(l) l).ToList
		XREFLayer.UpdateLayers(layerListNew, Me.rb_Color.Checked)
		' Only the update for the checked radio rebuilds the view, so calling both refreshes
		' whichever mode is active.
		Me.UpdateLineTypeList()
		Me.UpdateColorList()
	End Sub

	Private Sub frmXREFLayers_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
		UpdateColorList()
		UpdateLineTypeList()
	End Sub

	Public Property helpTopic As String
	Private Sub cmdHelp_Click(sender As System.Object, e As System.EventArgs) Handles cmdHelp.Click
		HelpHelper.ShowHelp(cmdHelp, Me.helpTopic)
	End Sub
End Class
