' A Windows Forms dialog that gathers settings for placing a catch basin and the pipe that joins
' it to an existing pipe network. The constructor fills the parts-list boxes and loads stored
' defaults into a PipeNetworkPartValues object. Selection events then cascade from parts list to
' family to size, filling each box from the item chosen above it. Load fills the surface list and
' preselects DefaultSurfaceName. OK copies every control back into pipeNtwkPartValues, saves the
' values and builds ReturnResult, while Cancel only sets StructureFamilyId to ObjectId.Null and
' saves nothing.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AECC.Interop.Land

Public Class frmCatchBasin
    ''' <summary>
    ''' Holds the stored defaults, created in the constructor with this form passed in. Controls are
    ''' written back into it on OK, and the cover is also written back whenever its text box
    ''' validates.
    ''' </summary>
    Public Property pipeNtwkPartValues() As PipeNetworkPartValues
    ''' <summary>
    ''' Assigned only in cmdOk_Click, and only when a surface is selected.
    ''' </summary>
    Public Property SurfaceObjId() As ObjectId
    ''' <summary>
    ''' Built only in cmdOk_Click, so it stays Nothing after Cancel.
    ''' </summary>
    Public Property ReturnResult() As ResultBuffer
    ''' <summary>
    ''' Read during Load to preselect a surface, so the caller must set it before the form is shown;
    ''' OK overwrites it with the chosen name or "NoneSpecified".
    ''' </summary>
    Public Property DefaultSurfaceName() As String

    Dim Helptopic As String

    ''' <summary>
    ''' The same PartsListItem objects go into both parts-list boxes in the same order, so an index
    ''' means the same list in each box. partsLists must hold at least one item, because index 0 is
    ''' selected without a check.
    ''' </summary>
    Public Sub New(ByRef partsLists As List(Of PartsListItem), myHelptopic As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Helptopic = myHelptopic

        'Put parts list items into the combo boxes.
        Dim partsList As PartsListItem
        For Each partsList In partsLists
            ComboBoxStructurePartsList.Items.Add(partsList)
            ComboBoxPipePartList.Items.Add(partsList)
        Next

        'Get last stored default values.
        pipeNtwkPartValues = New PipeNetworkPartValues(Me)
        ' Setting SelectedIndex raises the SelectedIndexChanged handlers, which fill the family
        ' boxes and, through them, the size boxes before any defaults are shown.
        ComboBoxStructurePartsList.SelectedIndex = 0
        ComboBoxPipePartList.SelectedIndex = 0

        TextBoxPipeCover.Text = pipeNtwkPartValues.Cover.ToString("0.00")
        chkAddToProfile.Checked = pipeNtwkPartValues.ShouldAddToProfile
        chkApplyPipeRules.Checked = pipeNtwkPartValues.ShouldApplyPipeRules
        cbxBreakPipes.Checked = pipeNtwkPartValues.ShouldAddStructure
        TextBoxMinimumPipeSlope.Text = pipeNtwkPartValues.MinimumPipeSlope.ToPipeGrade()
        ' Any stored value other than exactly "slope" selects the distance priority.
        If pipeNtwkPartValues.PrioritySlopeOrDistance = "slope" Then
            cboPriority.SelectedIndex = 0
        Else
            cboPriority.SelectedIndex = 1
        End If

        TextBoxStructureName.Text = pipeNtwkPartValues.StructureNameDefault
        TextBoxStructureNameBreak.Text = pipeNtwkPartValues.StructureBreakPipeNameDefault

    End Sub

    Private Sub ComboBoxStructurePartsList_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles ComboBoxStructurePartsList.SelectedIndexChanged
        ' No null check is needed because the constructor always selects an item in this box.
        Dim thePartList As PartsListItem = TryCast(Me.ComboBoxStructurePartsList.SelectedItem, PartsListItem)
        Me.ComboBoxStructurePartFamily.Items.Clear()
        Dim partfamilyitem As PartFamilyItem
        For Each partfamilyitem In thePartList.StructureList
            Me.ComboBoxStructurePartFamily.Items.Add(partfamilyitem)
        Next
        ' A parts list with no structure families leaves both boxes empty. Every later
        ' TryCast(...).ObjId in cmdOk_Click depends on this cascade having selected an item in
        ' each family and size box.
        If Me.ComboBoxStructurePartFamily.Items.Count > 0 Then Me.ComboBoxStructurePartFamily.SelectedIndex = 0

        ' The break-structure boxes are filled from the same StructureList, so both structure
        ' family boxes start on the same family object.
        Me.ComboBoxStructurePartFamilyBreak.Items.Clear()
        Dim partfamilyitem2 As PartFamilyItem
        For Each partfamilyitem2 In thePartList.StructureList
            Me.ComboBoxStructurePartFamilyBreak.Items.Add(partfamilyitem2)
        Next
        If Me.ComboBoxStructurePartFamilyBreak.Items.Count > 0 Then Me.ComboBoxStructurePartFamilyBreak.SelectedIndex = 0

    End Sub

    Private Sub ComboBoxPipePartList_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles ComboBoxPipePartList.SelectedIndexChanged
        Dim thePartList As PartsListItem = TryCast(Me.ComboBoxPipePartList.SelectedItem, PartsListItem)
        Me.ComboBoxPipePartFamily.Items.Clear()
        Dim partfamilyitem As PartFamilyItem
        For Each partfamilyitem In thePartList.PipeList
            Me.ComboBoxPipePartFamily.Items.Add(partfamilyitem)
        Next
        ' This assumes PipeList is not empty; unlike the structure handler, index 0 is set without
        ' a count check.
        Me.ComboBoxPipePartFamily.SelectedIndex = 0

        ' Makes the structure parts list follow the pipe parts list; because both boxes hold the
        ' same items in the same order, the same index picks the same PartsListItem. Changing the
        ' structure box does not change the pipe box.
        Me.ComboBoxStructurePartsList.SelectedIndex = Me.ComboBoxPipePartList.SelectedIndex

    End Sub

    Private Sub ComboBoxStructurePartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles ComboBoxStructurePartFamily.SelectedIndexChanged
        Dim thePartFamily As PartFamilyItem = TryCast(Me.ComboBoxStructurePartFamily.SelectedItem, PartFamilyItem)
        Me.ComboBoxStructurePartSize.Items.Clear()
        ' Sizes are cached on the PartFamilyItem, so the document is queried only the first time a
        ' family is chosen. Both structure boxes share the same family objects, so sizes loaded
        ' through one box are reused by the other.
        If thePartFamily.Sizes.Count = 0 Then 'if this list is empty then populate it.
            CivilApplication.ActiveDocument.GetStructurePartSizes(thePartFamily.ObjId, thePartFamily)
        End If
        Dim partSizeItem As PartSizeItem
        For Each partSizeItem In thePartFamily.Sizes
            Me.ComboBoxStructurePartSize.Items.Add(partSizeItem)
        Next
        Me.ComboBoxStructurePartSize.SelectedIndex = 0

    End Sub
    Private Sub ComboBoxStructurePartFamilyBreak_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles ComboBoxStructurePartFamilyBreak.SelectedIndexChanged
        Dim thePartFamily As PartFamilyItem = TryCast(Me.ComboBoxStructurePartFamilyBreak.SelectedItem, PartFamilyItem)
        Me.ComboBoxStructurePartSizeBreak.Items.Clear()
        ' Same caching as the main structure family box; a family with no sizes after the lookup
        ' makes index 0 below fail.
        If thePartFamily.Sizes.Count = 0 Then 'if this list is empty then populate it.
            CivilApplication.ActiveDocument.GetStructurePartSizes(thePartFamily.ObjId, thePartFamily)
        End If
        Dim partSizeItem As PartSizeItem
        For Each partSizeItem In thePartFamily.Sizes
            Me.ComboBoxStructurePartSizeBreak.Items.Add(partSizeItem)
        Next
        Me.ComboBoxStructurePartSizeBreak.SelectedIndex = 0

    End Sub
    Private Sub ComboBoxPipePartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles ComboBoxPipePartFamily.SelectedIndexChanged
        Dim partfamilyitem As PartFamilyItem = TryCast(Me.ComboBoxPipePartFamily.SelectedItem, PartFamilyItem)
        Me.ComboBoxPipePartSize.Items.Clear()
        ' Pipe families load their sizes through GetPipePartSizes rather than the structure
        ' lookup.
        If partfamilyitem.Sizes.Count = 0 Then 'if this list is empty then populate it.
            CivilApplication.ActiveDocument.GetPipePartSizes(partfamilyitem.ObjId, partfamilyitem)
        End If
        Dim partSizeItem As PartSizeItem
        For Each partSizeItem In partfamilyitem.Sizes
            Me.ComboBoxPipePartSize.Items.Add(partSizeItem)
        Next
        Me.ComboBoxPipePartSize.SelectedIndex = 0

    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' DefaultSurfaceName records the choice for the next time the dialog opens.
        If cboSurface.SelectedIndex > -1 Then
            DefaultSurfaceName = cboSurface.SelectedItem.ToString
        Else
            DefaultSurfaceName = "NoneSpecified"
        End If

        pipeNtwkPartValues.ShouldAddToProfile = Me.chkAddToProfile.Checked
        pipeNtwkPartValues.ShouldApplyPipeRules = Me.chkApplyPipeRules.Checked
        pipeNtwkPartValues.ShouldAddStructure = Me.cbxBreakPipes.Checked
        pipeNtwkPartValues.Cover = Me.TextBoxPipeCover.Text.ToDouble
        pipeNtwkPartValues.MinimumPipeSlope = Me.TextBoxMinimumPipeSlope.Text.ToPipeGrade
        ' Each TryCast relies on the selection cascade having left an item selected in every
        ' family and size box.
        pipeNtwkPartValues.StructureFamilyId = TryCast(Me.ComboBoxStructurePartFamily.SelectedItem, PartFamilyItem).ObjId
        pipeNtwkPartValues.StructureSizeId = TryCast(Me.ComboBoxStructurePartSize.SelectedItem, PartSizeItem).ObjId
        pipeNtwkPartValues.StructureNameDefault = Me.TextBoxStructureName.Text
        pipeNtwkPartValues.StructureBreakPipeFamilyId = TryCast(Me.ComboBoxStructurePartFamilyBreak.SelectedItem, PartFamilyItem).ObjId
        pipeNtwkPartValues.StructureBreakPipeSizeId = TryCast(Me.ComboBoxStructurePartSizeBreak.SelectedItem, PartSizeItem).ObjId
        pipeNtwkPartValues.StructureBreakPipeNameDefault = Me.TextBoxStructureNameBreak.Text
        pipeNtwkPartValues.PipeFamilyId = TryCast(Me.ComboBoxPipePartFamily.SelectedItem, PartFamilyItem).ObjId
        pipeNtwkPartValues.PipeSizeId = TryCast(Me.ComboBoxPipePartSize.SelectedItem, PartSizeItem).ObjId
        pipeNtwkPartValues.DistanceAboveExistingPipe = Me.TextDistanceAboveExisting.Text.ToDouble
        ' The displayed text of the combo boxes is stored, not their index.
        pipeNtwkPartValues.DistanceAboveExistingTakenTo = Me.cboNewInvertCenterObvert.Text
        pipeNtwkPartValues.DistanceAboveExistingTakenFrom = Me.cboExistingInvertCenterObvert.Text
        Dim doc As CivilDocument = CivilApplication.ActiveDocument
        ' Sizes are divided by 1000 in a metric drawing and left unchanged otherwise; for example,
        ' a metric inner diameter of 300 is stored as 0.3.
        Dim metric As Double = 1
        If doc.IsMetricDrawing Then metric = 1000
        Dim ps As PartSizeItem = TryCast(ComboBoxPipePartSize.SelectedItem, PartSizeItem)
        ' Round parts store their inner diameter; all other shapes store their height.
        If ps.IsRoundPipeOrStructure Then
            pipeNtwkPartValues.PipeInnerDiameterOrHeight = ps.InnerDia / metric
        Else
            pipeNtwkPartValues.PipeInnerDiameterOrHeight = ps.Height / metric
        End If

        If cboPriority.SelectedIndex = 0 Then
            pipeNtwkPartValues.PrioritySlopeOrDistance = "slope"
        Else
            pipeNtwkPartValues.PrioritySlopeOrDistance = "distance"
        End If
        ' Values are saved before the result buffer is built, so the defaults persist once OK is
        ' pressed.
        pipeNtwkPartValues.SaveValues()


        ' On a modal form, setting DialogResult closes the dialog once this handler returns.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' The surface entry is "NONE" when nothing is selected, which differs from the
        ' "NoneSpecified" kept in DefaultSurfaceName.
        ReturnResult = New ResultBuffer()
        If cboSurface.SelectedIndex > -1 Then
            ReturnResult.AddStringToResult("surface", cboSurface.SelectedItem.ToString)
            SurfaceObjId = doc.GetSurfaceObjIdByName(cboSurface.SelectedItem.ToString)
        Else
            ReturnResult.AddStringToResult("surface", "NONE")
        End If
        ReturnResult.AddBooleanToResult("addtoprofile", chkAddToProfile.Checked)
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Only this one field is reset; the other values keep what was loaded, and SaveValues is
        ' not called.
        pipeNtwkPartValues.StructureFamilyId = ObjectId.Null
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub frmCatchBasin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Removes any existing items so the list holds only the current drawing's surfaces.
        If cboSurface.Items.Count > 0 Then
            cboSurface.Items.Clear()
        End If
        ' The surfaces are read through the COM interop database of the active document and added
        ' by name in collection order.
        Dim surfaces As AeccSurfaces = CType(CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AutoCAD.Interop.IAcadDocument).Database, AeccDatabase).Surfaces
        Dim surface As AeccSurface
        For u As Integer = 0 To surfaces.Count - 1
            surface = surfaces(u)
            cboSurface.Items.Add(surface.Name)
        Next

        ' The first surface is the fallback choice; the default name below overrides it when it is
        ' found.
        If cboSurface.Items.Count > 0 Then
            cboSurface.SelectedIndex = 0
        End If

        ' FindStringExact matches the first item whose whole text equals the name, ignoring case.
        ' DefaultSurfaceName must be set before the form loads to have any effect.
        Dim i As Integer = cboSurface.FindStringExact(DefaultSurfaceName)
        If i > -1 Then
            cboSurface.SelectedIndex = i
        End If
        ' When the value changes, cbxBreakPipes_CheckedChanged runs and enables or disables the
        ' break-structure controls to match.
        cbxBreakPipes.Checked = pipeNtwkPartValues.ShouldAddStructure
    End Sub

    Private Sub TextBoxPipeCover_Validated(sender As Object, e As EventArgs) Handles TextBoxPipeCover.Validated
        ' The text is parsed and shown again with three decimals, while the constructor uses two;
        ' for example, "1.5" becomes "1.500".
        pipeNtwkPartValues.Cover = TextBoxPipeCover.Text.ToDouble
        TextBoxPipeCover.Text = pipeNtwkPartValues.Cover.ToString("0.000")
    End Sub

    Private Sub TextBoxStructureName_Validated(sender As Object, e As EventArgs) Handles TextBoxStructureName.Validated
        ' The name is cleaned only after focus leaves the box, so the text read on OK is already
        ' cleaned.
        TextBoxStructureName.Text = TextBoxStructureName.Text.CleanInputForCivil3DName
    End Sub


    Private Sub TextBoxMinimumPipeSlope_Validated(sender As Object, e As EventArgs) Handles TextBoxMinimumPipeSlope.Validated
        ' The text is parsed into a grade and formatted back, so any accepted input is shown in
        ' one standard form.
        TextBoxMinimumPipeSlope.Text = TextBoxMinimumPipeSlope.Text.ToPipeGrade.ToPipeGrade()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        HelpHelper.ShowHelp(cmdHelp, Helptopic)
    End Sub

    ''' <summary>
    ''' Swaps the layout: with slope priority the slope row sits at the top (top 104) and the
    ''' distance rows below it, and with distance priority the distance rows move up to tops 104 to
    ''' 150 and the slope row drops to 196. The label and hint texts change to match.
    ''' </summary>
    Private Sub cboPriority_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPriority.SelectedIndexChanged
        If cboPriority.SelectedIndex = 0 Then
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
        ' This only enables or disables the controls; cmdOk_Click reads the break-structure values
        ' whether or not the box is checked.
        ComboBoxStructurePartFamilyBreak.Enabled = cbxBreakPipes.Checked
        ComboBoxStructurePartSizeBreak.Enabled = cbxBreakPipes.Checked
        TextBoxStructureNameBreak.Enabled = cbxBreakPipes.Checked
    End Sub
End Class
