Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DataObjects
Imports Autodesk.AECC.Interop.Land

''' <summary>
''' Settings dialog for placing catch basins. It loads the stored defaults from
''' PipeNetworkPartValues, saves them again on Ok, and hands the surface and profile choices back in
''' ReturnResult.
''' </summary>
Public Class frmCatchBasin

    Public Property pipeNtwkPartValues As PipeNetworkPartValues
    Public Property SurfaceObjId As ObjectId
    Public Property ReturnResult As ResultBuffer
    Public Property DefaultSurfaceName As String
    Private Helptopic As String

    Public Sub New(ByRef partsLists As List(Of PartsListItem), ByVal myHelptopic As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Helptopic = myHelptopic

        'populate all parts lists in Combo Box
        For Each myPartsListItem As PartsListItem In partsLists
            ComboBoxStructurePartsList.Items.Add(myPartsListItem)
            ComboBoxPipePartList.Items.Add(myPartsListItem)
        Next

        pipeNtwkPartValues = New PipeNetworkPartValues(Me)

        'set the partslistcombo boxes to the first index so that the events are triggered to update the part familylists
        ComboBoxStructurePartsList.SelectedIndex = 0
        ' Setting index 0 raises SelectedIndexChanged, and each handler sets its child combo to
        ' index 0 in turn. This fills the family and size lists down the chain. partsLists must
        ' hold at least one item, because selecting index 0 of an empty combo throws.
        ComboBoxPipePartList.SelectedIndex = 0

        'populate the datafields
        TextBoxPipeCover.Text = pipeNtwkPartValues.Cover.ToString("0.00")
        chkAddToProfile.Checked = pipeNtwkPartValues.ShouldAddToProfile
        chkApplyPipeRules.Checked = pipeNtwkPartValues.ShouldApplyPipeRules
        cbxBreakPipes.Checked = pipeNtwkPartValues.ShouldAddStructure
        TextBoxMinimumPipeSlope.Text = pipeNtwkPartValues.MinimumPipeSlope.ToPipeGrade

        ' Any stored value other than "slope" selects the distance priority. It must match the
        ' strings written in cmdOk_Click.
        If pipeNtwkPartValues.PrioritySlopeOrDistance = "slope" Then
            cboPriority.SelectedIndex = 0
        Else
            cboPriority.SelectedIndex = 1
        End If

        TextBoxStructureName.Text = pipeNtwkPartValues.StructureNameDefault

        TextBoxStructureNameBreak.Text = pipeNtwkPartValues.StructureBreakPipeNameDefault

    End Sub


    Private Sub ComboBoxStructurePartsList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStructurePartsList.SelectedIndexChanged

        ' Retrieve selected item

        Dim selectedItem As PartsListItem = TryCast(ComboBoxStructurePartsList.SelectedItem, PartsListItem)
        ComboBoxStructurePartFamily.Items.Clear()
        ' Both structure family combos are filled from one parts list. Setting index 0 cascades
        ' into the size handler; a parts list with no structure families leaves them empty.
        For Each myPartFamilyItem As PartFamilyItem In selectedItem.StructureList
            ComboBoxStructurePartFamily.Items.Add(myPartFamilyItem)
        Next
        If ComboBoxStructurePartFamily.Items.Count > 0 Then ComboBoxStructurePartFamily.SelectedIndex = 0

        ComboBoxStructurePartFamilyBreak.Items.Clear()
        For Each myPartFamilyItem As PartFamilyItem In selectedItem.StructureList
            ComboBoxStructurePartFamilyBreak.Items.Add(myPartFamilyItem)
        Next
        If ComboBoxStructurePartFamilyBreak.Items.Count > 0 Then ComboBoxStructurePartFamilyBreak.SelectedIndex = 0

    End Sub

    Private Sub ComboBoxPipePartList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPipePartList.SelectedIndexChanged

        ' Retrieve selected item
        Dim selectedItem As PartsListItem = TryCast(ComboBoxPipePartList.SelectedItem, PartsListItem)
        ComboBoxPipePartFamily.Items.Clear()
        For Each myPartFamilyItem As PartFamilyItem In selectedItem.PipeList
            ComboBoxPipePartFamily.Items.Add(myPartFamilyItem)
        Next
        ComboBoxPipePartFamily.SelectedIndex = 0
        ' The structure parts list combo is hidden, so the visible pipe parts list choice drives
        ' both. Catch basin and break structures therefore always come from the same parts list.
        ComboBoxStructurePartsList.SelectedIndex = ComboBoxPipePartList.SelectedIndex

    End Sub

    Private Sub ComboBoxStructurePartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStructurePartFamily.SelectedIndexChanged

        'get the part sizes list of the selected part family
        Dim pf As PartFamilyItem = TryCast(ComboBoxStructurePartFamily.SelectedItem, PartFamilyItem)
        ComboBoxStructurePartSize.Items.Clear()

        'Enumerate through all the part sizes and add them to the list
        If pf.Sizes.Count = 0 Then 'this is for projects where the user chooses to import parts and uses for example the Imperial Pipe part to create metric parts
            Dim myCivDoc As CivilDocument = CivilApplication.ActiveDocument
            myCivDoc.GetStructurePartSizes(pf.ObjId, pf)
        End If

        For Each myNewPartSize As PartSizeItem In pf.Sizes
            ComboBoxStructurePartSize.Items.Add(myNewPartSize)
        Next

        ComboBoxStructurePartSize.SelectedIndex = 0


    End Sub

    Private Sub ComboBoxStructurePartFamilyBreak_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStructurePartFamilyBreak.SelectedIndexChanged

        'get the part sizes list of the selected part family
        Dim pf As PartFamilyItem = TryCast(ComboBoxStructurePartFamilyBreak.SelectedItem, PartFamilyItem)
        ComboBoxStructurePartSizeBreak.Items.Clear()

        'Enumerate through all the part sizes and add them to the list
        If pf.Sizes.Count = 0 Then 'this is for projects where the user chooses to import parts and uses for example the Imperial Pipe part to create metric parts
            Dim myCivDoc As CivilDocument = CivilApplication.ActiveDocument
            myCivDoc.GetStructurePartSizes(pf.ObjId, pf)
        End If

        For Each myNewPartSize As PartSizeItem In pf.Sizes
            ComboBoxStructurePartSizeBreak.Items.Add(myNewPartSize)
        Next

        ComboBoxStructurePartSizeBreak.SelectedIndex = 0

    End Sub

    Private Sub ComboBoxPipePartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPipePartFamily.SelectedIndexChanged

        'get the part sizes list of the selected part family
        Dim pf As PartFamilyItem = TryCast(ComboBoxPipePartFamily.SelectedItem, PartFamilyItem)
        ComboBoxPipePartSize.Items.Clear()

        'Enumerate through all the part sizes and add them to the list
        If pf.Sizes.Count = 0 Then 'this is for projects where the user chooses to import parts and uses for example the Imperial Pipe part to create metric parts
            Dim myCivDoc As CivilDocument = CivilApplication.ActiveDocument
            ' Pipe families use GetPipePartSizes; the two structure handlers use
            ' GetStructurePartSizes.
            myCivDoc.GetPipePartSizes(pf.ObjId, pf)
        End If

        For Each myNewPartSize As PartSizeItem In pf.Sizes
            ComboBoxPipePartSize.Items.Add(myNewPartSize)
        Next

        ComboBoxPipePartSize.SelectedIndex = 0

    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click

        If cboSurface.SelectedIndex > -1 Then
            DefaultSurfaceName = cboSurface.SelectedItem.ToString
        Else
            ' This sentinel goes to DefaultSurfaceName. The result buffer below uses "NONE"
            ' instead, so callers must check the one they read.
            DefaultSurfaceName = "NoneSpecified"
        End If

        pipeNtwkPartValues.ShouldAddToProfile = chkAddToProfile.Checked
        pipeNtwkPartValues.ShouldApplyPipeRules = chkApplyPipeRules.Checked
        pipeNtwkPartValues.ShouldAddStructure = cbxBreakPipes.Checked
        pipeNtwkPartValues.Cover = TextBoxPipeCover.Text.ToDouble
        pipeNtwkPartValues.MinimumPipeSlope = TextBoxMinimumPipeSlope.Text.ToPipeGrade

        ' These casts assume every combo holds a selection. They are DropDownList combos that the
        ' handlers always set to index 0.
        pipeNtwkPartValues.StructureFamilyId = (TryCast(ComboBoxStructurePartFamily.SelectedItem, PartFamilyItem)).ObjId
        pipeNtwkPartValues.StructureSizeId = (TryCast(ComboBoxStructurePartSize.SelectedItem, PartSizeItem)).ObjId
        pipeNtwkPartValues.StructureNameDefault = TextBoxStructureName.Text

        pipeNtwkPartValues.StructureBreakPipeFamilyId = (TryCast(ComboBoxStructurePartFamilyBreak.SelectedItem, PartFamilyItem)).ObjId
        pipeNtwkPartValues.StructureBreakPipeSizeId = (TryCast(ComboBoxStructurePartSizeBreak.SelectedItem, PartSizeItem)).ObjId
        pipeNtwkPartValues.StructureBreakPipeNameDefault = TextBoxStructureNameBreak.Text

        pipeNtwkPartValues.PipeFamilyId = (TryCast(ComboBoxPipePartFamily.SelectedItem, PartFamilyItem)).ObjId
        pipeNtwkPartValues.PipeSizeId = (TryCast(ComboBoxPipePartSize.SelectedItem, PartSizeItem)).ObjId

        pipeNtwkPartValues.DistanceAboveExistingPipe = TextDistanceAboveExisting.Text.ToDouble
        pipeNtwkPartValues.DistanceAboveExistingTakenTo = cboNewInvertCenterObvert.Text
        pipeNtwkPartValues.DistanceAboveExistingTakenFrom = cboExistingInvertCenterObvert.Text

        'set the Inner Diameter of the pipe part in pipenetwork pipe values based on drawing units
        Dim myCivDoc As CivilDocument = CivilApplication.ActiveDocument
        ' Metric sizes are divided by 1000, for example an InnerDia of 300 gives 0.3. Imperial
        ' sizes pass through with a factor of 1.
        Dim metricFactor As Double = 1
        If myCivDoc.IsMetricDrawing Then metricFactor = 1000
        Dim mysPartSize As PartSizeItem = TryCast(ComboBoxPipePartSize.SelectedItem, PartSizeItem)
        ' Non-round pipes store Height in PipeInnerDiameterOrHeight.
        If mysPartSize.IsRoundPipeOrStructure Then
            pipeNtwkPartValues.PipeInnerDiameterOrHeight = mysPartSize.InnerDia / metricFactor
        Else 'rectangular pipe
            pipeNtwkPartValues.PipeInnerDiameterOrHeight = mysPartSize.Height / metricFactor
        End If

        'save the last selected priority
        If cboPriority.SelectedIndex = 0 Then
            ' These two strings are what the constructor compares against when the dialog next
            ' opens.
            pipeNtwkPartValues.PrioritySlopeOrDistance = "slope"
        Else
            pipeNtwkPartValues.PrioritySlopeOrDistance = "distance"
        End If

        ' Values are saved before the result buffer is built, so the defaults persist even if
        ' building the result fails.
        pipeNtwkPartValues.SaveValues()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        ReturnResult = New ResultBuffer
        If cboSurface.SelectedIndex > -1 Then
            ceResultBuffer.AddStringToResult(ReturnResult, "surface", cboSurface.SelectedItem.ToString)
            ' SurfaceObjId is set only when a surface is selected; otherwise it keeps whatever
            ' value it had.
            SurfaceObjId = myCivDoc.GetSurfaceObjIdByName(cboSurface.SelectedItem.ToString)
        Else
            ceResultBuffer.AddStringToResult(ReturnResult, "surface", "NONE")
        End If
        ' The calling command reads the "surface" and "addtoprofile" keys from this buffer.
        ceResultBuffer.AddBooleanToResult(ReturnResult, "addtoprofile", chkAddToProfile.Checked)

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click

        ' Cancel is signalled only through this null id; the other values are left as loaded.
        pipeNtwkPartValues.StructureFamilyId = ObjectId.Null 'this is so that the CatchBasinProps command can check for a cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub frmCatchBasin_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'populate the surface combo box with all surfaces
        If cboSurface.Items.Count > 0 Then cboSurface.Items.Clear()
        ' Surfaces are read through COM on every load, so the list reflects the drawing at the
        ' moment the dialog is shown.
        Dim civDoc As AeccDatabase = CType(ceApp.AeccCOMApp.ActiveDocument.Database, AeccDatabase)
        Dim outerSurfacesColl As AeccSurfaces = civDoc.Surfaces
        Dim i As Integer
        For i = 0 To outerSurfacesColl.Count - 1
            Dim outersurf As AeccSurface
            outersurf = outerSurfacesColl.Item(i)
            cboSurface.Items.Add(outersurf.Name)
        Next
        If cboSurface.Items.Count > 0 Then cboSurface.SelectedIndex = 0
        ' FindStringExact matches the whole name, ignoring case. DefaultSurfaceName must be set
        ' before the form is shown; if it is not found, the first surface stays selected.
        Dim ind As Integer = cboSurface.FindStringExact(DefaultSurfaceName)
        If ind > -1 Then cboSurface.SelectedIndex = ind

        'set the break pipe checkbox control
        cbxBreakPipes.Checked = pipeNtwkPartValues.ShouldAddStructure

    End Sub

    Private Sub TextBoxPipeCover_Validated(sender As Object, e As EventArgs) Handles TextBoxPipeCover.Validated

        'Control input on the form so that it is always a double.
        pipeNtwkPartValues.Cover = TextBoxPipeCover.Text.ToDouble

        ' Formats to three decimals, while the constructor uses two; for example "2" becomes
        ' "2.000".
        TextBoxPipeCover.Text = pipeNtwkPartValues.Cover.ToString("0.000")

    End Sub

    Private Sub TextBoxStructureName_Validated(sender As Object, e As EventArgs) Handles TextBoxStructureName.Validated

        'Strip out illegal characters
        TextBoxStructureName.Text = TextBoxStructureName.Text.CleanInputForCivil3DName

    End Sub

    Private Sub TextBoxMinimumPipeSlope_Validated(sender As Object, e As EventArgs) Handles TextBoxMinimumPipeSlope.Validated

        ' The inner call parses the text to a grade and the outer call formats it back, so the box
        ' always shows the normalised form.
        TextBoxMinimumPipeSlope.Text = TextBoxMinimumPipeSlope.Text.ToPipeGrade.ToPipeGrade

    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

        HelpHelper.ShowHelp(cmdHelp, Helptopic)

    End Sub

    ''' <summary>
    ''' Index 0 reproduces the designer layout. Index 1 swaps the rows: the distance rows move up to
    ''' Step 2, and the slope row becomes the Step 3 warning. Keep these coordinates in step with
    ''' any layout change in the designer.
    ''' </summary>
    Private Sub cboPriority_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPriority.SelectedIndexChanged

        'Change the form displays to suit the priority selected
        If cboPriority.SelectedIndex = 0 Then 'the user/designer chose to use a SLOPE from the cb to the existing network

            'Prepare the boxes to fill in the text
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

            'Prepare the boxes to fill in the text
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

    ''' <summary>
    ''' This only disables the controls. cmdOk_Click still reads the break structure family, size
    ''' and name whether or not the box is checked.
    ''' </summary>
    Private Sub cbxBreakPipes_CheckedChanged(sender As Object, e As EventArgs) Handles cbxBreakPipes.CheckedChanged

        ComboBoxStructurePartFamilyBreak.Enabled = cbxBreakPipes.Checked
        ComboBoxStructurePartSizeBreak.Enabled = cbxBreakPipes.Checked
        TextBoxStructureNameBreak.Enabled = cbxBreakPipes.Checked

    End Sub


End Class
