' Lets the user pick a part family from one of the active pipe document's parts lists and shows
' that family's size filters. On load the parts-list combo is filled from the document settings
' and the last list becomes the default. SelectPartsList then fills the family list with
' part-domain families, and ListSizeFilters finds the highlighted family by name and lists its
' size filters. That family is kept in CurrentlySelectedPartFamily, which the caller reads through
' SelectedPartFamily after the dialog hides. Changing the combo or the family selection runs these
' steps again.
Imports Autodesk.AECC.Interop
Public Class frmPipeEdit4SelectParts

    Dim doc As UiPipe.IAeccPipeDocument
    Dim PipeSettingsRoot As Pipe.AeccPipeSettingsRoot
    Dim CollectionOfPartsLists As Pipe.AeccPartLists
    Dim CurrentlySelectedPartsList As Pipe.AeccPartList
    Dim CurrentlySelectedPartFamily As Pipe.AeccPartFamily


    ''' <summary>
    ''' Returns whatever ListSizeFilters last resolved, so it is Nothing when no family is
    ''' highlighted.
    ''' </summary>
    Public ReadOnly Property SelectedPartFamily() As Pipe.AeccPartFamily
        Get
            SelectedPartFamily = CurrentlySelectedPartFamily
        End Get

    End Property

    Private Sub frmPipeEdit4SelectParts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        doc = ceApp.PipeCOMApp.ActiveDocument
        PipeSettingsRoot = doc.Settings
        CollectionOfPartsLists = PipeSettingsRoot.PartLists
        cboPartsList.Items.Clear()
        Dim CurrentPartsList As Pipe.AeccPartList
        For i = 0 To CollectionOfPartsLists.Count - 1
            CurrentPartsList = CollectionOfPartsLists.Item(i)
            cboPartsList.Items.Add(CurrentPartsList.Name)

        Next
        ' After the loop this holds the last parts list, so that one is the default.
        ' Cleared so a family chosen on an earlier showing is not returned.
        CurrentlySelectedPartFamily = Nothing

        If CurrentPartsList IsNot Nothing Then
            cboPartsList.Text = CurrentPartsList.Name
            SelectPartsList()
        End If
    End Sub

    Private Sub SelectPartsList()
        Dim PartsListName As String
        Dim CurrentPartFamily As Pipe.AeccPartFamily
        PartsListName = cboPartsList.Text
        ' The list is looked up by the name shown in the combo, while the load loop reads lists by
        ' index.
        CurrentlySelectedPartsList = CollectionOfPartsLists.Item(PartsListName)
        lstPartFamily.Items.Clear()
        Dim i As Integer

        For i = 0 To CurrentlySelectedPartsList.Count - 1
            CurrentPartFamily = CurrentlySelectedPartsList.Item(i)

            ' Only part-domain families are offered, so families from other domains never become
            ' selectable.
            If CurrentPartFamily.Domain = Pipe.AeccPipeNetworkDomain.aeccPipeNetworkDomainPart Then
                lstPartFamily.Items.Add(CurrentPartFamily.Name)
            End If

        Next

        ' The family list has just been cleared, so nothing is highlighted; this empties the size
        ' filters and resets the chosen family to Nothing.
        ListSizeFilters()
    End Sub

    Private Sub ListSizeFilters()
        lstSizeFilters.Items.Clear()
        If lstPartFamily.SelectedIndex = -1 Then
            CurrentlySelectedPartFamily = Nothing
            Exit Sub
        End If

        Dim SelectedPartFamilyName As String
        SelectedPartFamilyName = lstPartFamily.SelectedItem.ToString
        Dim SelectedPartsFamily As Pipe.AeccPartFamily
        Dim i As Integer
        For i = 0 To CurrentlySelectedPartsList.Count - 1
            If CurrentlySelectedPartsList.Item(i).Name = SelectedPartFamilyName Then
                SelectedPartsFamily = CurrentlySelectedPartsList.Item(i)
                CurrentlySelectedPartFamily = CurrentlySelectedPartsList.Item(i)
                ' Setting i to Count ends the loop at the first name match, so a later family with
                ' the same name is ignored.
                i = CurrentlySelectedPartsList.Count
            End If
        Next

        ' If no family name matched, the size-filter list stays empty.
        If SelectedPartsFamily Is Nothing Then Exit Sub

        Dim SelectedPartSizeFilters As Pipe.AeccPartSizeFilters
        SelectedPartSizeFilters = SelectedPartsFamily.SizeFilters
        Dim NumberOfPartSizeFilters As Integer
        NumberOfPartSizeFilters = SelectedPartSizeFilters.Count
        Dim CurrentSizeFilter As String
        Dim j As Integer
        lstSizeFilters.Items.Clear()
        For j = 0 To NumberOfPartSizeFilters - 1
            CurrentSizeFilter = SelectedPartSizeFilters.Item(j).Name
            lstSizeFilters.Items.Add(CurrentSizeFilter)

        Next


    End Sub

    Private Sub cboPartsList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPartsList.SelectedIndexChanged
        SelectPartsList()
    End Sub

    Private Sub lstPartFamily_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstPartFamily.SelectedIndexChanged
        ListSizeFilters()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' OK runs no check, so SelectedPartFamily can be Nothing when the caller reads it.
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub
End Class
