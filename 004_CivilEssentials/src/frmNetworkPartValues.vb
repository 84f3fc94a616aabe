' Lets the user pick a parts list, family and size for structures and for pipes, then keeps the
' chosen ids in properties and in a dictionary. Selection cascades through the handlers. Changing
' a parts list refills its family box and selects the first family, which refills the size box and
' selects the first size. OK reads the four ObjectIds, writes them and an add-structure flag
' through Util.Write_To_Dictionary, then closes with OK. Cancel only resets StructureFamilyId to
' ObjectId.Null.
Imports Autodesk.Civil.ApplicationServices

Public Class frmNetworkPartValues

    ''' <summary>
    ''' These are filled from the selected combo items when OK is clicked; Cancel sets only
    ''' StructureFamilyId, to ObjectId.Null.
    ''' </summary>
    Public Property StructureFamilyId As Autodesk.AutoCAD.DatabaseServices.ObjectId
    Public Property StructureSizeId As Autodesk.AutoCAD.DatabaseServices.ObjectId
    Public Property PipeFamilyId As Autodesk.AutoCAD.DatabaseServices.ObjectId
    Public Property PipeSizeId As Autodesk.AutoCAD.DatabaseServices.ObjectId

    Public Sub New(ByRef partsLists As List(Of PartsListItem))

        ' This call is required by the designer.
        InitializeComponent()

        ' Every parts list goes into both boxes, so structures and pipes can come from different
        ' lists.
        For Each plist In partsLists
            ComboBoxStructurePartsList.Items.Add(plist)
            ComboBoxPipePartList.Items.Add(plist)
        Next
        ' Setting SelectedIndex here raises the selection handlers, which fill the family and size
        ' boxes; an empty partsLists makes index 0 out of range.
        ComboBoxStructurePartsList.SelectedIndex = 0
        ComboBoxPipePartList.SelectedIndex = 0

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub ComboBoxStructurePartsList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStructurePartsList.SelectedIndexChanged

        Dim partsList = TryCast(ComboBoxStructurePartsList.SelectedItem, PartsListItem)

        ' Clearing first drops the families of the previously selected parts list.
        ComboBoxStructurePartFamily.Items.Clear()
        For Each partFamilyItem In partsList.StructureList
            ComboBoxStructurePartFamily.Items.Add(partFamilyItem)
        Next
        ' Selecting the first family refills the size box through its handler.
        If ComboBoxStructurePartFamily.Items.Count > 0 Then ComboBoxStructurePartFamily.SelectedIndex = 0

    End Sub

    Private Sub ComboBoxPipePartList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPipePartList.SelectedIndexChanged

        Dim partsList = TryCast(ComboBoxPipePartList.SelectedItem, PartsListItem)

        ComboBoxPipePartFamily.Items.Clear()
        For Each partFamilyItem In partsList.PipeList
            ComboBoxPipePartFamily.Items.Add(partFamilyItem)
        Next
        ' Unlike the structure handler, this selects index 0 without a count check, so each parts
        ' list is expected to hold at least one pipe family.
        ComboBoxPipePartFamily.SelectedIndex = 0

    End Sub

    Private Sub ComboBoxStructurePartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStructurePartFamily.SelectedIndexChanged

        Dim structurePartFamilyItem = TryCast(ComboBoxStructurePartFamily.SelectedItem, PartFamilyItem)

        ComboBoxStructurePartSize.Items.Clear()

        ' Sizes are loaded only while the family item's Sizes is empty. The item itself is passed
        ' to GetStructurePartSizes, and the loop below reads its Sizes; a family that already
        ' holds sizes is reused when reselected.
        If structurePartFamilyItem.Sizes.Count = 0 Then
            CivilDocumentExtensions.GetStructurePartSizes(CivilApplication.ActiveDocument, structurePartFamilyItem.ObjId, structurePartFamilyItem)
        End If

        For Each structurePartSizeItem In structurePartFamilyItem.Sizes
            ComboBoxStructurePartSize.Items.Add(structurePartSizeItem)
        Next
        ComboBoxStructurePartSize.SelectedIndex = 0

    End Sub

    Private Sub ComboBoxPipePartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPipePartFamily.SelectedIndexChanged

        Dim pipePartFamilyItem = TryCast(ComboBoxPipePartFamily.SelectedItem, PartFamilyItem)

        ComboBoxPipePartSize.Items.Clear()

        ' Same lazy loading as the structure sizes, through GetPipePartSizes.
        If pipePartFamilyItem.Sizes.Count = 0 Then
            CivilDocumentExtensions.GetPipePartSizes(CivilApplication.ActiveDocument, pipePartFamilyItem.ObjId, pipePartFamilyItem)
        End If

        For Each pipePartSizeItem In pipePartFamilyItem.Sizes
            ComboBoxPipePartSize.Items.Add(pipePartSizeItem)
        Next
        ComboBoxPipePartSize.SelectedIndex = 0

    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click

        ' Each combo box holds family or size items, so the ObjectId is taken from the selected
        ' item.
        StructureFamilyId = (TryCast(ComboBoxStructurePartFamily.SelectedItem, PartFamilyItem)).ObjId
        StructureSizeId = (TryCast(ComboBoxStructurePartSize.SelectedItem, PartSizeItem)).ObjId

        PipeFamilyId = (TryCast(ComboBoxPipePartFamily.SelectedItem, PartFamilyItem)).ObjId
        PipeSizeId = (TryCast(ComboBoxPipePartSize.SelectedItem, PartSizeItem)).ObjId

        '------------------------------Structure and Pipe Part Values---------------------

        Dim rbList As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ' Stored in the order structure family, structure size, pipe family, pipe size; anything
        ' reading this key must use the same order.
        rbList.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5006, StructureFamilyId))
        rbList.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5006, StructureSizeId))
        rbList.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5006, PipeFamilyId))
        rbList.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5006, PipeSizeId))

        Util.Write_To_Dictionary("Civil Essentials", "PipeNetworkPartValuesKey", rbList)
        rbList.Dispose()

        '------------------------------Add Structure bool---------------------
        Dim rbAddStr As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ' Stores the inverse of the checkbox as text, so a checked box is written as "False".
        rbAddStr.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5005, (CheckBoxDontAddStructure.Checked <> True).ToString))

        Util.Write_To_Dictionary("Civil Essentials", "PipeNetworkShouldAddStructureKey", rbAddStr)
        rbAddStr.Dispose()

        '-----------------------Dialog result--------------------------------
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click

        ' Callers can test this property for ObjectId.Null to detect a cancelled dialog.
        StructureFamilyId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub
End Class
