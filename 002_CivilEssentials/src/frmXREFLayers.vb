''' <summary>
''' Lists the layers whose color or linetype does not match their XREF counterpart and lets the user
''' reset the selected ones. The constructor keeps the caller's list, and each refresh filters that
''' same list again. Two radio buttons choose which property is compared. Each refresh method
''' rebuilds the view only when its own button is checked, so calling both is harmless.
''' </summary>
Public Class frmXREFLayers

    Public Sub New(ByRef layerInfoList As List(Of XREFLayerItem), ByVal helpTopicToUse As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.LayInfoList = layerInfoList
        Me.ListViewLayers.View = View.Details
        Me.helpTopic = helpTopicToUse
    End Sub

    Private Property LayInfoList As List(Of XREFLayerItem)

    Private Sub UpdateColorList()

        ' Does nothing when no list was given or color mode is off; otherwise it clears the view
        ' and adds a row for each layer whose ColorMatches is false.
        If (Not (LayInfoList Is Nothing)) And rb_Color.Checked Then
            Dim layerList = (From l In LayInfoList Where (Not l.ColorMatches) Select l).ToList
            Me.ListViewLayers.Items.Clear()

            For Each layer In layerList
                Dim lvitem As New ListViewItem(layer.LayerNameXREF, 0)
                lvitem.SubItems.Add(layer.ColorLayer.ColorNameForDisplay)
                lvitem.SubItems.Add(layer.ColorLayerXREF.ColorNameForDisplay)
                Me.ListViewLayers.Items.Add(lvitem)
            Next

        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for both the cleared and the set button, but only the set one passes
    ''' the Checked test and rebuilds.
    ''' </summary>
    Private Sub rb_Color_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Color.CheckedChanged
        UpdateColorList()
    End Sub

    Private Sub UpdateLineTypeList()
        If (Not (LayInfoList Is Nothing)) And rb_Linetype.Checked Then

            Dim layerList = (From l In LayInfoList Where (Not l.LinetypeMatches) Select l).ToList
            Me.ListViewLayers.Items.Clear()

            For Each layer In layerList
                Dim lvitem As New ListViewItem(layer.LayerNameXREF, 0)
                lvitem.SubItems.Add(layer.LinetypeName)
                lvitem.SubItems.Add(layer.LinetypeNameXREF)
                Me.ListViewLayers.Items.Add(lvitem)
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

        'Grab selected layers
        Dim selLayerL = (From i In Me.ListViewLayers.SelectedItems Select (TryCast(i, ListViewItem).SubItems(0).Text)).ToList

        'Grab relevant layer info
        Dim layerL = (From l In Me.LayInfoList Where selLayerL.Contains(l.LayerNameXREF) Select l).ToList

        ' Layers are matched by the first column's text, so every entry sharing a selected XREF
        ' name is passed on, and the flag tells UpdateLayers which mode is active.
        XREFLayer.UpdateLayers(layerL, rb_Color.Checked)
        ' Both refreshes run because only the checked mode rebuilds.
        Me.UpdateLineTypeList()
        Me.UpdateColorList()

    End Sub

    Private Sub frmXREFLayers_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Fills the list on first display; if neither button is checked, it stays empty.
        Me.UpdateColorList()
        Me.UpdateLineTypeList()
    End Sub

#Region "Help"
    Public Property helpTopic As String

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        HelpHelper.ShowHelp(cmdHelp, helpTopic)
    End Sub
#End Region

End Class
