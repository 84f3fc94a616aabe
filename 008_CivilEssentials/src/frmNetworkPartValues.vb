' Lets the user pick a structure and a pipe, each by parts list, family and size, and saves the
' choice. Each combo box's SelectedIndexChanged handler refills the box below it, so setting an
' index in the constructor cascades from parts list to family to size on both sides. On OK the
' four chosen ObjectIds go into the public properties and, with an add-structure flag, into a
' "Civil Essentials" dictionary through Util.Write_To_Dictionary. Cancel clears only
' StructureFamilyId.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices

Public Class frmNetworkPartValues
    ''' <summary>
    ''' Set by the OK handler; Cancel resets only this id to ObjectId.Null, so the other three keep
    ''' their earlier values.
    ''' </summary>
    Public Property StructureFamilyId As ObjectId
    Public Property StructureSizeId As ObjectId
    Public Property PipeFamilyId As ObjectId
    Public Property PipeSizeId As ObjectId

    ''' <summary>
    ''' Each parts list item goes into both the structure and the pipe boxes, so the two sides
    ''' choose independently from the same set.
    ''' </summary>
    Public Sub New(ByRef partsLists As List(Of PartsListItem))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        For Each partsList As PartsListItem In partsLists
            ComboBoxStructurePartsList.Items.Add(partsList)
            ComboBoxPipePartList.Items.Add(partsList)
        Next
        ' Setting the index raises SelectedIndexChanged, which fills the family box and, through
        ' that box's handler, the size box.
        ComboBoxStructurePartsList.SelectedIndex = 0
        ComboBoxPipePartList.SelectedIndex = 0
    End Sub

    Private Sub ComboBoxStructurePartsList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStructurePartsList.SelectedIndexChanged
        Dim selectedItem As PartsListItem = TryCast(ComboBoxStructurePartsList.SelectedItem, PartsListItem)
        ComboBoxStructurePartFamily.Items.Clear()
        For Each structureItem As PartFamilyItem In selectedItem.StructureList
            ComboBoxStructurePartFamily.Items.Add(structureItem)
        Next
        If ComboBoxStructurePartFamily.Items.Count > 0 Then ComboBoxStructurePartFamily.SelectedIndex = 0
    End Sub

    Private Sub ComboBoxPipePartList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPipePartList.SelectedIndexChanged
        Dim selectedItem As PartsListItem = TryCast(ComboBoxPipePartList.SelectedItem, PartsListItem)
        ComboBoxPipePartFamily.Items.Clear()
        For Each pipeItem As PartFamilyItem In selectedItem.PipeList
            ComboBoxPipePartFamily.Items.Add(pipeItem)
        Next
        ComboBoxPipePartFamily.SelectedIndex = 0
    End Sub
    Private Sub ComboBoxStructurePartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStructurePartFamily.SelectedIndexChanged
        Dim selectedItem As PartFamilyItem = TryCast(ComboBoxStructurePartFamily.SelectedItem, PartFamilyItem)
        ComboBoxStructurePartSize.Items.Clear()
        ' Sizes are fetched from the active Civil document only while the family item's list is
        ' empty, so choosing the same family again reuses the sizes the item already holds.
        If selectedItem.Sizes.Count = 0 Then
            Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
            civDoc.GetStructurePartSizes(selectedItem.ObjId, selectedItem)
        End If
        For Each structureItem As PartSizeItem In selectedItem.Sizes
            ComboBoxStructurePartSize.Items.Add(structureItem)
        Next
        ComboBoxStructurePartSize.SelectedIndex = 0
    End Sub

    Private Sub ComboBoxPipePartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPipePartFamily.SelectedIndexChanged
        Dim selectedItem As PartFamilyItem = TryCast(ComboBoxPipePartFamily.SelectedItem, PartFamilyItem)
        ComboBoxPipePartSize.Items.Clear()
        ' Same lazy loading as the structure side, using the pipe size lookup instead.
        If selectedItem.Sizes.Count = 0 Then
            Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
            civDoc.GetPipePartSizes(selectedItem.ObjId, selectedItem)
        End If
        For Each structureItem As PartSizeItem In selectedItem.Sizes
            ComboBoxPipePartSize.Items.Add(structureItem)
        Next
        ComboBoxPipePartSize.SelectedIndex = 0
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        StructureFamilyId = TryCast(ComboBoxStructurePartFamily.SelectedItem, PartFamilyItem).ObjId
        StructureSizeId = TryCast(ComboBoxStructurePartSize.SelectedItem, PartSizeItem).ObjId
        PipeFamilyId = TryCast(ComboBoxPipePartFamily.SelectedItem, PartFamilyItem).ObjId
        PipeSizeId = TryCast(ComboBoxPipePartSize.SelectedItem, PartSizeItem).ObjId
        ' The values are stored in the order structure family, structure size, pipe family, pipe
        ' size, and any reader of "PipeNetworkPartValuesKey" must use the same positions.
        Dim rb As New ResultBuffer
        rb.Add(New TypedValue(LispDataType.ObjectId, StructureFamilyId))
        rb.Add(New TypedValue(LispDataType.ObjectId, StructureSizeId))
        rb.Add(New TypedValue(LispDataType.ObjectId, PipeFamilyId))
        rb.Add(New TypedValue(LispDataType.ObjectId, PipeSizeId))
        Util.Write_To_Dictionary("Civil Essentials", "PipeNetworkPartValuesKey", rb)
        rb.Dispose()
        Dim rb2 As New ResultBuffer
        ' Stores the inverse of the "don't add" box as text, so an unchecked box writes "True" and
        ' a checked one writes "False".
        rb2.Add(New TypedValue(LispDataType.Text, (Not CheckBoxDontAddStructure.Checked).ToString))
        Util.Write_To_Dictionary("Civil Essentials", "PipeNetworkShouldAddStructureKey", rb2)
        rb2.Dispose()
        ' Assigning DialogResult closes the form when it is shown modally and returns OK to the
        ' caller.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        StructureFamilyId = ObjectId.Null
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
