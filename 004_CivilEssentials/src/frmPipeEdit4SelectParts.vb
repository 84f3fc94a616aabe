' Lets the user pick a pipe part family from the active document's parts lists. Load fills the
' combo with every parts list name and selects the last one. Choosing a list fills the family list
' with pipe-domain families only, and choosing a family fills the size filters and records that
' family. The caller reads SelectedPartFamily after the form hides itself with OK or Cancel.
Option Compare Text

Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AECC.Interop.Pipe

Public Class frmPipeEdit4SelectParts

    Private doc As IAeccPipeDocument
    Private PipeSettingsRoot As AeccPipeSettingsRoot
    Private CollectionOfPartsLists As AeccPartLists
    Private CurrentlySelectedPartsList As AeccPartList
    Private CurrentlySelectedPartFamily As AeccPartFamily


    ''' <summary>
    ''' This is Nothing until a family is chosen. It keeps its value on Cancel too, so callers
    ''' should check DialogResult first.
    ''' </summary>
    Public ReadOnly Property SelectedPartFamily() As AeccPartFamily
        Get
            Return CurrentlySelectedPartFamily
        End Get
    End Property

    Private Sub frmPipeEdit4SelectParts_Load(sender As Object, e As EventArgs) Handles Me.Load
        doc = ceApp.PipeCOMApp.ActiveDocument
        PipeSettingsRoot = doc.Settings
        CollectionOfPartsLists = PipeSettingsRoot.PartLists
        cboPartsList.Items.Clear()
        Dim tmpPartsList As AeccPartList
        For i As Integer = 0 To CollectionOfPartsLists.Count - 1
            tmpPartsList = CollectionOfPartsLists.Item(i)
            cboPartsList.Items.Add(tmpPartsList.Name)
        Next
        CurrentlySelectedPartFamily = Nothing
        ' After the loop this holds the last list. It stays Nothing only when the document has no
        ' parts lists.
        If tmpPartsList IsNot Nothing Then
            cboPartsList.Text = tmpPartsList.Name
            ' This is called directly, so the family list is filled whether or not setting Text
            ' raises the index-change event.
            SelectPartsList()
        End If
    End Sub

    Private Sub SelectPartsList()
        Dim strPartsList As String = cboPartsList.Text
        ' The lookup is by name, so it relies on the combo text matching an existing parts list.
        CurrentlySelectedPartsList = CollectionOfPartsLists.Item(strPartsList)
        lstPartFamily.Items.Clear()
        Dim tmpFamily As AeccPartFamily
        For iPart As Integer = 0 To CurrentlySelectedPartsList.Count - 1
            tmpFamily = CurrentlySelectedPartsList.Item(iPart)
            If tmpFamily.Domain = AeccPipeNetworkDomain.aeccDomPipe Then
                lstPartFamily.Items.Add(tmpFamily.Name)
            End If
        Next
        ' The family list was just cleared, so nothing is selected here. This clears the size
        ' filters and resets the chosen family to Nothing.
        ListSizeFilters()
    End Sub

    Private Sub ListSizeFilters()
        lstSizeFilters.Items.Clear()
        If lstPartFamily.SelectedIndex = -1 Then
            CurrentlySelectedPartFamily = Nothing
            Exit Sub
        End If
        Dim strFamily As String = lstPartFamily.SelectedItem.ToString
        Dim tmpFamily As AeccPartFamily = Nothing
        For iFamily As Integer = 0 To CurrentlySelectedPartsList.Count - 1
            ' Option Compare Text makes this name match case-insensitive. Pushing the index past
            ' the end keeps the first match.
            If CurrentlySelectedPartsList.Item(iFamily).Name = strFamily Then
                tmpFamily = CurrentlySelectedPartsList.Item(iFamily)
                CurrentlySelectedPartFamily = CurrentlySelectedPartsList.Item(iFamily)
                iFamily = CurrentlySelectedPartsList.Count 'so we stop looping
            End If
        Next
        If tmpFamily IsNot Nothing Then
            Dim actFilters As AeccPartSizeFilters
            Dim strFilter As String
            Dim iFilter As Integer
            actFilters = tmpFamily.SizeFilters
            Dim iListCount As Integer = actFilters.Count
            lstSizeFilters.Items.Clear()
            For iFilter = 0 To iListCount - 1
                strFilter = actFilters.Item(iFilter).Name
                lstSizeFilters.Items.Add(strFilter)
            Next
        End If
    End Sub

    Private Sub cboPartsList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPartsList.SelectedIndexChanged
        SelectPartsList()
    End Sub

    Private Sub lstPartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstPartFamily.SelectedIndexChanged
        ListSizeFilters()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' The form is hidden rather than closed, so the caller can still read SelectedPartFamily.
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub
End Class
