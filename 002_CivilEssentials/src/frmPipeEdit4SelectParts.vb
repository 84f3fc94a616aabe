Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AECC.Interop.Pipe

''' <summary>
''' Dialog that lists the active drawing's parts lists, then that list's pipe families, then the
''' size filters of the chosen family; the caller reads SelectedPartFamily after it closes.
''' </summary>
Public Class frmPipeEdit4SelectParts
    Dim doc As IAeccPipeDocument
    Dim PipeSettingsRoot As AeccPipeSettingsRoot
    Dim CollectionOfPartsLists As AeccPartLists
    Dim CurrentlySelectedPartsList As AeccPartList
    Dim CurrentlySelectedPartFamily As AeccPartFamily

    ''' <summary>
    ''' Nothing whenever no family is selected in lstPartFamily, so the caller must check for
    ''' Nothing as well as DialogResult.
    ''' </summary>
    Public ReadOnly Property SelectedPartFamily() As AeccPartFamily
        Get
            'The parts list is already stored in the collection of parts list data
            Return CurrentlySelectedPartFamily
        End Get
    End Property

    Private Sub frmPipeEdit4SelectParts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        doc = ceApp.PipeCOMApp.ActiveDocument
        PipeSettingsRoot = doc.Settings
        CollectionOfPartsLists = PipeSettingsRoot.PartLists
        cboPartsList.Items.Clear()
        Dim x As Integer
        Dim CurrentParts As AeccPartList
        For x = 0 To CollectionOfPartsLists.Count - 1
            'Add the item to the table so the user can select it
            CurrentParts = CollectionOfPartsLists.Item(x)
            cboPartsList.Items.Add(CurrentParts.Name)
        Next
        ' After the loop CurrentParts holds the last parts list, so the dialog opens with the last
        ' list chosen.
        CurrentlySelectedPartFamily = Nothing
        If CurrentParts IsNot Nothing Then
            cboPartsList.Text = CurrentParts.Name
            SelectPartsList()
        End If
        Exit Sub
    End Sub
    Private Sub SelectPartsList()
        Dim SelectedPartsList As String
        Dim x As Integer
        Dim part As AeccPartFamily

        SelectedPartsList = cboPartsList.Text
        ' The list is looked up by the combo text, so that text must match a parts list name
        ' exactly.
        CurrentlySelectedPartsList = CollectionOfPartsLists.Item(SelectedPartsList)
        lstPartFamily.Items.Clear()

        For x = 0 To CurrentlySelectedPartsList.Count - 1
            'Add the item to the table so the user can select it
            part = CurrentlySelectedPartsList.Item(x)
            ' Only pipe-domain families are listed, so list positions do not match positions in
            ' the parts list; ListSizeFilters finds the family by name for that reason.
            If (part.Domain = AeccPipeNetworkDomain.aeccDomPipe) Then
                lstPartFamily.Items.Add(part.Name)
            End If
        Next

        ' lstPartFamily was just cleared and has no selection, so this empties the sizes and
        ' resets the selected family to Nothing.
        ListSizeFilters()

        Exit Sub
    End Sub
    Private Sub ListSizeFilters()
        Dim PartToUse As String
        Dim x As Integer
        Dim CurrentParts As AeccPartFamily = Nothing
        Dim CurrentSizeCount As Integer
        Dim CurSizeCollection As AeccPartSizeFilters
        Dim CurSizeFilter As AeccPartSizeFilter
        Dim FilterName As String
        Dim NominalSize As Double

        lstSizeFilters.Items.Clear()

        If lstPartFamily.SelectedIndex = -1 Then
            'No part is selected and there is no sizes to show and no selected part to return.
            'Remember to set the class scoped variables to nothing so when we return to SetClassValuesToStoreSelectedData,
            'something not error or store invalid data in the case of no seelction since some commands are reset options
            'that are done before the GetItem command.
            CurrentlySelectedPartFamily = Nothing
        Else
            PartToUse = lstPartFamily.SelectedItem.ToString
            '------------------------------------------------------------------------------------------------
            'Find the parts family in question in the part list.
            'Not the best way but saves a lot of typing.
            '------------------------------------------------------------------------------------------------
            For x = 0 To CurrentlySelectedPartsList.Count - 1
                ' The first family with a matching name wins.
                If CurrentlySelectedPartsList.Item(x).Name = PartToUse Then
                    CurrentParts = CurrentlySelectedPartsList.Item(x)
                    CurrentlySelectedPartFamily = CurrentlySelectedPartsList.Item(x)
                    ' Pushing x to Count ends the For loop once the family is found.
                    x = CurrentlySelectedPartsList.Count
                End If
            Next
            '------------------------------------------------------------------------------------------------

            '------------------------------------------------------------------------------------------------
            'Now that that part is found, list its sizes
            '------------------------------------------------------------------------------------------------
            If CurrentParts IsNot Nothing Then
                'First retrieve the total list of all collections of sizes available for the part
                CurSizeCollection = CurrentParts.SizeFilters
                'Next determine how many different size filters (i.e. 55, 75 116...pressure class) are
                'available for that part.
                'Pressure class filters will be very common, if you select that then a new list will
                'become available for your selection of the actual pressure class name.
                'usually size filters are last but one can bet a wide number of options.
                'Here we list all then available options for the item selected
                'in the cboPartsList filter above
                CurrentSizeCount = CurSizeCollection.Count
                lstSizeFilters.Items.Clear()
                For x = 0 To CurrentSizeCount - 1
                    'For each size avaialbe for the part in question, list it.
                    CurSizeFilter = CurSizeCollection.Item(x)
                    FilterName = CurSizeFilter.Name
                    lstSizeFilters.Items.Add(FilterName)
                Next
            End If
        End If
        Exit Sub
    End Sub
    Private Sub cboPartsList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPartsList.SelectedIndexChanged
        SelectPartsList()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Each change of selection updates the family returned to the caller.
    ''' </summary>
    Private Sub lstPartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstPartFamily.SelectedIndexChanged
        ListSizeFilters()
        Exit Sub
    End Sub
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' The form is only hidden, so the caller can still read SelectedPartFamily.
        Me.Hide()
    End Sub
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' The last selected family stays set on Cancel, so the caller must check DialogResult
        ' before using it.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

End Class
