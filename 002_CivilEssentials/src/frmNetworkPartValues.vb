Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class frmNetworkPartValues
#Region "Properties"
    Public Property StructureFamilyId As ObjectId
    Public Property StructureSizeId As ObjectId
    Public Property PipeFamilyId As ObjectId
    Public Property PipeSizeId As ObjectId

#End Region
#Region "Constructor"
    Sub New(ByRef partsLists As List(Of PartsListItem))
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' Populate the comboboxes
        For Each list In partsLists
            ComboBoxStructurePartsList.Items.Add(list)
            ComboBoxPipePartList.Items.Add(list)
        Next
        ' Setting index 0 raises SelectedIndexChanged, which fills the family and size boxes in
        ' turn. So partsLists needs at least one item, each list needs at least one pipe family,
        ' and each family needs at least one size, or a SelectedIndex = 0 throws.
        ComboBoxStructurePartsList.SelectedIndex = 0
        ComboBoxPipePartList.SelectedIndex = 0
    End Sub
#End Region
#Region "Eventhandlers"
    Private Sub ComboBoxStructurePartsList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStructurePartsList.SelectedIndexChanged
        'Update list of structure part family
        Dim partsList = TryCast(ComboBoxStructurePartsList.SelectedItem, PartsListItem)
        ComboBoxStructurePartFamily.Items.Clear()
        For Each part In partsList.StructureList
            ComboBoxStructurePartFamily.Items.Add(part)
        Next
        If ComboBoxStructurePartFamily.Items.Count > 0 Then ComboBoxStructurePartFamily.SelectedIndex = 0
    End Sub
    Private Sub ComboBoxPipePartList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPipePartList.SelectedIndexChanged
        'Update list of pipe part family
        Dim partsList = TryCast(ComboBoxPipePartList.SelectedItem, PartsListItem)
        ComboBoxPipePartFamily.Items.Clear()
        For Each part In partsList.PipeList
            ComboBoxPipePartFamily.Items.Add(part)
        Next
        ComboBoxPipePartFamily.SelectedIndex = 0
    End Sub
    Private Sub ComboBoxStructurePartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStructurePartFamily.SelectedIndexChanged
        'Update list of structure part size
        Dim part = TryCast(ComboBoxStructurePartFamily.SelectedItem, PartFamilyItem)
        ComboBoxStructurePartSize.Items.Clear()

        'If the part doesn't have any sizes stored, get them
        If part.Sizes.Count = 0 Then
            Dim civilDoc = CivilApplication.ActiveDocument
            civilDoc.GetStructurePartSizes(part.ObjId, part)
        End If

        For Each size As PartSizeItem In part.Sizes
            ComboBoxStructurePartSize.Items.Add(size)
        Next
        ' This still throws if the family has no sizes after the query.
        ComboBoxStructurePartSize.SelectedIndex = 0
    End Sub
    Private Sub ComboBoxPipePartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPipePartFamily.SelectedIndexChanged
        'Update list of pipe part size
        Dim part = TryCast(ComboBoxPipePartFamily.SelectedItem, PartFamilyItem)
        ComboBoxPipePartSize.Items.Clear()

        'If the part doesn't have any sizes try to get them again
        If part.Sizes.Count = 0 Then
            Dim civilDoc = CivilApplication.ActiveDocument
            civilDoc.GetPipePartSizes(part.ObjId, part)
        End If

        For Each size As PartSizeItem In part.Sizes
            ComboBoxPipePartSize.Items.Add(size)
        Next
        ComboBoxPipePartSize.SelectedIndex = 0
    End Sub
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        'Set the values
        Me.StructureFamilyId = (TryCast(ComboBoxStructurePartFamily.SelectedItem, PartFamilyItem)).ObjId
        Me.StructureSizeId = (TryCast(ComboBoxStructurePartSize.SelectedItem, PartSizeItem)).ObjId
        Me.PipeFamilyId = (TryCast(ComboBoxPipePartFamily.SelectedItem, PartFamilyItem)).ObjId
        Me.PipeSizeId = (TryCast(ComboBoxPipePartSize.SelectedItem, PartSizeItem)).ObjId
        'Write to dictionary
        Dim result As New ResultBuffer
        result.Add(New TypedValue(LispDataType.ObjectId, Me.StructureFamilyId))
        result.Add(New TypedValue(LispDataType.ObjectId, Me.StructureSizeId))
        result.Add(New TypedValue(LispDataType.ObjectId, Me.PipeFamilyId))
        result.Add(New TypedValue(LispDataType.ObjectId, Me.PipeSizeId))
        Util.Write_To_Dictionary("Civil Essentials", "PipeNetworkPartValuesKey", result)
        result.Dispose()

        Dim result2 As New ResultBuffer
        ' The stored value is the inverse of the checkbox, so it answers "should add", saved as
        ' the text "True" or "False".
        result2.Add(New TypedValue(LispDataType.Text, (Not CheckBoxDontAddStructure.Checked).ToString))
        Util.Write_To_Dictionary("Civil Essentials", "PipeNetworkShouldAddStructureKey", result2)
        result2.Dispose()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        'Set the values as null indicating that nothing was selected.
        Me.StructureFamilyId = ObjectId.Null
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

#End Region

End Class
