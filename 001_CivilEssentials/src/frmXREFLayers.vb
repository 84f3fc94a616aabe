' Shows which layers differ from their xref counterparts in either color or linetype, depending on
' which radio button is checked, and lets the user reset the selected ones. The caller's item list
' is held for the form's lifetime and every refresh rebuilds the list view from it. Both refresh
' methods are called on show, on reset and on radio changes, but only the one whose button is
' checked repopulates the view.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmXREFLayers

    Sub New(ByRef layerInfoList As List(Of XREFLayerItem), ByVal helpTopicToUse As String)

        InitializeComponent()
        ' Kept as the caller's list, so later refreshes re-read the same items' match flags.
        Me.LayInfoList = layerInfoList

        ListViewLayers.View = View.Details
        Me.helpTopic = helpTopicToUse

    End Sub
    Private Property LayInfoList As List(Of XREFLayerItem)
    Private Sub UpdateColorList()
        Dim LayInfoListToUse As List(Of XREFLayerItem)
        ' When color is not the checked mode, the view is left untouched for the linetype refresh
        ' to fill.
        If Not LayInfoList Is Nothing And rb_Color.Checked Then
            LayInfoListToUse = (From l As XREFLayerItem In LayInfoList Where Not l.ColorMatches Select l).ToList

            ListViewLayers.Items.Clear()
            For Each da As XREFLayerItem In LayInfoListToUse

                ' Column zero holds the xref layer name, which the reset button later uses to find
                ' the selected items.
                Dim lvItemX As New ListViewItem(da.LayerNameXREF, 0)
                lvItemX.SubItems.Add(da.ColorLayer.ColorNameForDisplay)
                lvItemX.SubItems.Add(da.ColorLayerXREF.ColorNameForDisplay)
                ListViewLayers.Items.Add(lvItemX)

            Next

        End If
    End Sub
    ''' <summary>
    ''' Fires for both the button being checked and the one being cleared; only the checked one
    ''' rebuilds.
    ''' </summary>
    Private Sub rb_Color_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Color.CheckedChanged

        UpdateColorList()

    End Sub
    Private Sub UpdateLineTypeList()
        Dim LayInfoListToUse As List(Of XREFLayerItem)
        If Not LayInfoList Is Nothing And rb_Linetype.Checked Then
            LayInfoListToUse = (From l As XREFLayerItem In LayInfoList Where Not l.LinetypeMatches Select l).ToList

            ListViewLayers.Items.Clear()

            For Each da As XREFLayerItem In LayInfoListToUse

                Dim lvItemX As New ListViewItem(da.LayerNameXREF, 0)
                lvItemX.SubItems.Add(da.LinetypeName)
                lvItemX.SubItems.Add(da.LinetypeNameXREF)
                ListViewLayers.Items.Add(lvItemX)

            Next

        End If


    End Sub
    Private Sub rb_Linetype_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Linetype.CheckedChanged

        UpdateLineTypeList()

    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click

    End Sub

    Private Sub ButtonReset_Click(sender As Object, e As EventArgs) Handles ButtonReset.Click

        ' Selection is matched by name text, so every item sharing a selected name is included.
        Dim SelectedItemText As List(Of String) = (From i As Object In ListViewLayers.SelectedItems Select TryCast(i, ListViewItem).SubItems(0).Text).ToList
        Dim SelectedLayInfo As List(Of XREFLayerItem) = (From l As XREFLayerItem In LayInfoList Where
                                                         SelectedItemText.Contains(l.LayerNameXREF) Select l).ToList

        ' The color flag tells the update which property to reset, then both lists are refreshed.
        XREFLayer.UpdateLayers(SelectedLayInfo, rb_Color.Checked)
        UpdateLineTypeList()
        UpdateColorList()

    End Sub

    Private Sub frmXREFLayers_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        UpdateColorList()
        UpdateLineTypeList()
    End Sub

    Public Property helpTopic As String

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        HelpHelper.ShowHelp(Me.cmdHelp, helpTopic)
    End Sub
End Class
