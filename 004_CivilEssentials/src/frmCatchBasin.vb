' Shows a dialog that collects catch basin, break-structure and connecting-pipe settings, loads
' their starting values from PipeNetworkPartValues and writes them back on OK. Picking a pipe
' parts list sets the structure parts list to the same index. Each parts list change refills the
' family combos, and each family change refills its size combo. The Load event fills the surface
' list and then selects DefaultSurfaceName, so a caller should set that property before showing
' the form. OK saves the values and builds ReturnResult. Option Compare Text makes the string
' tests below case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AECC.Interop.Land

Public Class frmCatchBasin

    Public Property pipeNtwkPartValues As PipeNetworkPartValues
    Public Property SurfaceObjId As ObjectId
    Public Property ReturnResult As ResultBuffer
    Public Property DefaultSurfaceName As String
    Dim Helptopic As String

#Region "Initialization"

    Public Sub New(ByRef partsLists As List(Of PartsListItem), ByVal myHelptopic As String)

        ' This call is required by the designer.
        InitializeComponent()
        Helptopic = myHelptopic


        ' Both parts list combos get the same items in the same order, so an index in one combo
        ' names the same PartsListItem in the other. The pipe list handler relies on this.
        For Each li As PartsListItem In partsLists
            ComboBoxStructurePartsList.Items.Add(li)
            ComboBoxPipePartList.Items.Add(li)
        Next

        ' Initialize from saved settings
        Dim myform As frmCatchBasin = Me
        pipeNtwkPartValues = New PipeNetworkPartValues(myform)

        ' Setting index 0 raises SelectedIndexChanged, which cascades through family and size
        ' refills. The SelectedIndex = 0 calls here therefore assume partsLists has at least one
        ' entry.
        ComboBoxStructurePartsList.SelectedIndex = 0
        ' The pipe list handler also copies this index to the structure parts list, so both combos
        ' end up on the same parts list.
        ComboBoxPipePartList.SelectedIndex = 0
        TextBoxPipeCover.Text = pipeNtwkPartValues.Cover.ToString("0.00")
        chkAddToProfile.Checked = pipeNtwkPartValues.ShouldAddToProfile
        chkApplyPipeRules.Checked = pipeNtwkPartValues.ShouldApplyPipeRules

        cbxBreakPipes.Checked = pipeNtwkPartValues.ShouldAddStructure
        TextBoxMinimumPipeSlope.Text = pipeNtwkPartValues.MinimumPipeSlope.ToPipeGrade
        ' With Option Compare Text, "Slope" or "SLOPE" also selects index 0. Any other stored
        ' value, including an empty one, selects the distance layout. Both settings raise
        ' cboPriority_SelectedIndexChanged, which lays out the matching controls.
        If pipeNtwkPartValues.PrioritySlopeOrDistance = "slope" Then
            cboPriority.SelectedIndex = 0
        Else
            cboPriority.SelectedIndex = 1
        End If

        TextBoxStructureName.Text = pipeNtwkPartValues.StructureNameDefault
        TextBoxStructureNameBreak.Text = pipeNtwkPartValues.StructureBreakPipeNameDefault

    End Sub

#End Region

#Region "Form Functions"

    Private Sub ComboBoxStructurePartsList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxStructurePartsList.SelectedIndexChanged

        ' Refills both the catch basin and the break-structure family combos from the same
        ' StructureList, so the two combos hold the same PartFamilyItem objects.
        Dim li As PartsListItem = TryCast(ComboBoxStructurePartsList.SelectedItem, PartsListItem)

        ComboBoxStructurePartFamily.Items.Clear()
        For Each i As PartFamilyItem In li.StructureList
            ComboBoxStructurePartFamily.Items.Add(i)
        Next
        ' Every family and size combo takes index 0 after a refill, so a family or size list with
        ' no entries throws here; a parts list with no structure families leaves them empty.
        If ComboBoxStructurePartFamily.Items.Count > 0 Then ComboBoxStructurePartFamily.SelectedIndex = 0

        ComboBoxStructurePartFamilyBreak.Items.Clear()
        For Each i As PartFamilyItem In li.StructureList
            ComboBoxStructurePartFamilyBreak.Items.Add(i)
        Next
        If ComboBoxStructurePartFamilyBreak.Items.Count > 0 Then ComboBoxStructurePartFamilyBreak.SelectedIndex = 0

    End Sub

    Private Sub ComboBoxPipePartList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxPipePartList.SelectedIndexChanged

        Dim li As PartsListItem = TryCast(ComboBoxPipePartList.SelectedItem, PartsListItem)

        ComboBoxPipePartFamily.Items.Clear()
        For Each i As PartFamilyItem In li.PipeList
            ComboBoxPipePartFamily.Items.Add(i)
        Next
        ComboBoxPipePartFamily.SelectedIndex = 0

        ' Keeps the structure parts list in step with the pipe parts list. There is no reverse
        ' link, so changing the structure list alone does not move the pipe list.
        ComboBoxStructurePartsList.SelectedIndex = ComboBoxPipePartList.SelectedIndex

    End Sub

    Private Sub ComboBoxStructurePartFamily_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxStructurePartFamily.SelectedIndexChanged

        Dim i As PartFamilyItem = TryCast(ComboBoxStructurePartFamily.SelectedItem, PartFamilyItem)
        ComboBoxStructurePartSize.Items.Clear()
        ' Sizes are requested only while the family's Sizes list is empty, so a family is looked
        ' up once and then reused. Because the break combo shares the same PartFamilyItem objects,
        ' sizes loaded for one combo also serve the other.
        If i.Sizes.Count = 0 Then
            CivilApplication.ActiveDocument.GetStructurePartSizes(i.ObjId, i)
        End If
        For Each si As PartSizeItem In i.Sizes
            ComboBoxStructurePartSize.Items.Add(si)
        Next
        ComboBoxStructurePartSize.SelectedIndex = 0

    End Sub

    Private Sub ComboBoxStructurePartFamilyBreak_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxStructurePartFamilyBreak.SelectedIndexChanged

        Dim i As PartFamilyItem = TryCast(ComboBoxStructurePartFamilyBreak.SelectedItem, PartFamilyItem)
        ComboBoxStructurePartSizeBreak.Items.Clear()
        ' Uses the same lazy lookup as the catch basin family, through the shared PartFamilyItem
        ' objects.
        If i.Sizes.Count = 0 Then
            CivilApplication.ActiveDocument.GetStructurePartSizes(i.ObjId, i)
        End If
        For Each si As PartSizeItem In i.Sizes
            ComboBoxStructurePartSizeBreak.Items.Add(si)
        Next
        ComboBoxStructurePartSizeBreak.SelectedIndex = 0

    End Sub

    Private Sub ComboBoxPipePartFamily_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxPipePartFamily.SelectedIndexChanged

        Dim i As PartFamilyItem = TryCast(ComboBoxPipePartFamily.SelectedItem, PartFamilyItem)
        ComboBoxPipePartSize.Items.Clear()
        ' Pipe families use GetPipePartSizes rather than the structure lookup, but are cached in
        ' the same way in i.Sizes.
        If i.Sizes.Count = 0 Then
            CivilApplication.ActiveDocument.GetPipePartSizes(i.ObjId, i)
        End If
        For Each si As PartSizeItem In i.Sizes
            ComboBoxPipePartSize.Items.Add(si)
        Next
        ComboBoxPipePartSize.SelectedIndex = 0

    End Sub

#End Region

#Region "Button Actions"

    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        ' The surface name is taken before the values are saved. "NoneSpecified" stands in when no
        ' surface is selected.
        If cboSurface.SelectedIndex > -1 Then
            DefaultSurfaceName = cboSurface.SelectedItem.ToString
        Else
            DefaultSurfaceName = "NoneSpecified"
        End If
        pipeNtwkPartValues.ShouldAddToProfile = chkAddToProfile.Checked
        pipeNtwkPartValues.ShouldApplyPipeRules = chkApplyPipeRules.Checked
        pipeNtwkPartValues.ShouldAddStructure = cbxBreakPipes.Checked
        pipeNtwkPartValues.Cover = TextBoxPipeCover.Text.ToDouble
        pipeNtwkPartValues.MinimumPipeSlope = TextBoxMinimumPipeSlope.Text.ToPipeGrade
        pipeNtwkPartValues.StructureFamilyId = TryCast(ComboBoxStructurePartFamily.SelectedItem, PartFamilyItem).ObjId
        pipeNtwkPartValues.StructureSizeId = TryCast(ComboBoxStructurePartSize.SelectedItem, PartSizeItem).ObjId
        pipeNtwkPartValues.StructureNameDefault = TextBoxStructureName.Text

        pipeNtwkPartValues.StructureBreakPipeFamilyId = TryCast(ComboBoxStructurePartFamilyBreak.SelectedItem, PartFamilyItem).ObjId
        pipeNtwkPartValues.StructureBreakPipeSizeId = TryCast(ComboBoxStructurePartSizeBreak.SelectedItem, PartSizeItem).ObjId
        pipeNtwkPartValues.StructureBreakPipeNameDefault = TextBoxStructureNameBreak.Text

        pipeNtwkPartValues.PipeFamilyId = TryCast(ComboBoxPipePartFamily.SelectedItem, PartFamilyItem).ObjId
        pipeNtwkPartValues.PipeSizeId = TryCast(ComboBoxPipePartSize.SelectedItem, PartSizeItem).ObjId

        pipeNtwkPartValues.DistanceAboveExistingPipe = TextDistanceAboveExisting.Text.ToDouble
        pipeNtwkPartValues.DistanceAboveExistingTakenTo = cboNewInvertCenterObvert.Text
        pipeNtwkPartValues.DistanceAboveExistingTakenFrom = cboExistingInvertCenterObvert.Text

        Dim doc As CivilDocument = CivilApplication.ActiveDocument
        Dim SizeFactor As Double = 1
        ' In a metric drawing the size value is divided by 1000, so an InnerDia of 450 is stored
        ' as 0.45. Otherwise it is stored unchanged.
        If doc.IsMetricDrawing = True Then SizeFactor = 1000
        Dim mypipesize As PartSizeItem = TryCast(ComboBoxPipePartSize.SelectedItem, PartSizeItem)
        ' Round parts store their inner diameter; other shapes store their inner height.
        If mypipesize.IsRoundPipeOrStructure Then
            pipeNtwkPartValues.PipeInnerDiameterOrHeight = mypipesize.InnerDia / SizeFactor
        Else
            pipeNtwkPartValues.PipeInnerDiameterOrHeight = mypipesize.Height / SizeFactor
        End If

        ' Turns the combo index back into the same "slope" / "distance" strings that the
        ' constructor reads.
        If cboPriority.SelectedIndex = 0 Then
            pipeNtwkPartValues.PrioritySlopeOrDistance = "slope"
        Else
            pipeNtwkPartValues.PrioritySlopeOrDistance = "distance"
        End If

        ' Settings are saved only on this path; Cancel never calls SaveValues.
        pipeNtwkPartValues.SaveValues()

        ' Setting DialogResult on a modal form closes it only after this handler returns, so
        ' ReturnResult below is complete before ShowDialog returns to the caller.
        DialogResult = DialogResult.OK

        ReturnResult = New ResultBuffer
        ' ReturnResult always holds a "surface" entry and an "addtoprofile" entry. SurfaceObjId is
        ' assigned only when a surface is selected; otherwise it keeps its earlier value.
        If cboSurface.SelectedIndex > -1 Then
            AddStringToResult(ReturnResult, "surface", cboSurface.SelectedItem.ToString)
            SurfaceObjId = doc.GetSurfaceObjIdByName(cboSurface.SelectedItem.ToString)
        Else
            AddStringToResult(ReturnResult, "surface", "NONE")
        End If
        AddBooleanToResult(ReturnResult, "addtoprofile", chkAddToProfile.Checked)

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Clearing StructureFamilyId gives the caller a null id to test after a cancel.
        pipeNtwkPartValues.StructureFamilyId = ObjectId.Null
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub frmCatchBasin_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Clearing first stops surface names from being added twice if the form loads again.
        If cboSurface.Items.Count > 0 Then
            cboSurface.Items.Clear()
        End If
        'Add surfaces to the combo box

        Dim surfaces As AeccSurfaces = DirectCast(ceApp.AeccCOMApp.ActiveDocument.Database, AeccDatabase).Surfaces
        Dim surface As AeccSurface
        Dim i As Integer
        ' Surfaces are read through the COM interop collection by index, from 0 to Count - 1.
        For i = 0 To surfaces.Count - 1 Step 1
            surface = DirectCast(surfaces.Item(i), AeccSurface)
            cboSurface.Items.Add(surface.Name)
        Next
        If cboSurface.Items.Count > 0 Then
            cboSurface.SelectedIndex = 0
        End If

        'Load existing value if it exists
        Dim numSurf As Integer = cboSurface.FindStringExact(DefaultSurfaceName)
        If numSurf > -1 Then
            cboSurface.SelectedIndex = numSurf
        End If

        ' Sets the checkbox again from the stored value. CheckedChanged runs only when the value
        ' actually changes.
        cbxBreakPipes.Checked = pipeNtwkPartValues.ShouldAddStructure

    End Sub

    Private Sub TextBoxPipeCover_Validated(sender As Object, e As EventArgs) Handles TextBoxPipeCover.Validated
        ' Parses and then reformats the text, so "2.5" becomes "2.500" and the stored Cover
        ' matches what is shown.
        pipeNtwkPartValues.Cover = TextBoxPipeCover.Text.ToDouble
        TextBoxPipeCover.Text = pipeNtwkPartValues.Cover.ToString("0.000")
    End Sub


    Private Sub TextBoxStructureName_Validated(sender As Object, e As EventArgs) Handles TextBoxStructureName.Validated

        ' Replaces the typed name with its cleaned form once the field is validated.
        TextBoxStructureName.Text = TextBoxStructureName.Text.CleanInputForCivil3DName

    End Sub

#End Region


    Private Sub TextBoxMinimumPipeSlope_Validated(sender As Object, e As EventArgs) Handles TextBoxMinimumPipeSlope.Validated
        ' Parses the text to a grade and formats it back, so the box always shows the normalized
        ' form of what will be saved.
        TextBoxMinimumPipeSlope.Text = TextBoxMinimumPipeSlope.Text.ToPipeGrade.ToPipeGrade
    End Sub


    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

        HelpHelper.ShowHelp(cmdHelp, Helptopic)
    End Sub


    Private Sub cboPriority_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPriority.SelectedIndexChanged
        ' Index 0 (slope priority) places the slope row first, at top 104–107, with the distance
        ' rows under it. Otherwise the new and existing invert rows move to the top, at 104–150,
        ' and the slope row drops to 196–199 as an upper limit. Only label text and positions
        ' change; the same controls feed cmdOk_Click either way.
        If cboPriority.SelectedIndex = 0 Then
            ' Reorganize to fixed slope
            lblSlope.Left = 77
            lblSlope.Top = 107
            lblSlope.Text = "Slope:"
            TextBoxMinimumPipeSlope.Left = 194
            TextBoxMinimumPipeSlope.Top = 104

            lblstep3.Left = 9
            lblstep3.Top = 130
            lblawarrningwill.Left = 56
            lblawarrningwill.Top = 130

            lblthenew.Left = 142
            lblthenew.Top = 150
            cboNewInvertCenterObvert.Left = 194
            cboNewInvertCenterObvert.Top = 147

            lblislessthan.Left = 87
            lblislessthan.Top = 171
            lblislessthan.Text = "is less than"
            TextDistanceAboveExisting.Left = 194
            TextDistanceAboveExisting.Top = 171

            lblaboveexisting.Left = 112
            lblaboveexisting.Top = 193
            cboExistingInvertCenterObvert.Left = 194
            cboExistingInvertCenterObvert.Top = 193

            lblHint.Text = "When creating the pipe that connects the catch basin to the existing pipe network we will use a fixed slope from the catch basin to the existing network.  The priority of creating the new pipe will then be:"
        Else
            ' Reorganize to fixed height above the existing pipe
            lblSlope.Left = 77
            lblSlope.Top = 199
            lblSlope.Text = "Slope is less than"
            TextBoxMinimumPipeSlope.Left = 194
            TextBoxMinimumPipeSlope.Top = 196

            lblstep3.Left = 9
            lblstep3.Top = 174
            lblawarrningwill.Left = 56
            lblawarrningwill.Top = 174

            lblthenew.Left = 142
            lblthenew.Top = 107
            cboNewInvertCenterObvert.Left = 194
            cboNewInvertCenterObvert.Top = 104

            lblislessthan.Left = 87
            lblislessthan.Top = 128
            lblislessthan.Text = "will be"
            TextDistanceAboveExisting.Left = 194
            TextDistanceAboveExisting.Top = 128

            lblaboveexisting.Left = 112
            lblaboveexisting.Top = 150
            cboExistingInvertCenterObvert.Left = 194
            cboExistingInvertCenterObvert.Top = 150

            lblHint.Text = "When creating the pipe that connects the catch basin to the exisitng pipe we will place the pipe so that it reaches the existing pipe network at a specific distance above the existing network. The priority of creating the new pipe will then be:"

        End If

    End Sub

    Private Sub cbxBreakPipes_CheckedChanged(sender As Object, e As EventArgs) Handles cbxBreakPipes.CheckedChanged
        ' The break-structure controls are enabled only while pipes are set to be broken.
        ' cmdOk_Click still reads their selections either way.
        ComboBoxStructurePartFamilyBreak.Enabled = cbxBreakPipes.Checked
        ComboBoxStructurePartSizeBreak.Enabled = cbxBreakPipes.Checked
        TextBoxStructureNameBreak.Enabled = cbxBreakPipes.Checked
    End Sub
End Class
