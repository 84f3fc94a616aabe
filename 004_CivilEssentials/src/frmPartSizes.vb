Public Class frmPartSizes
    '**************************************************************************
    '*  Create an instance of this form and set properties then use ShowDialog()
    '*      Do not set properties after the Show/ShowDialog or you may set off a chain
    '*  event and get a crash
    '*
    '*  If you use ShowDialog() you can check the value of the dialog result (okay equals
    '*  DialogResult.OK.  So to use in code:
    '*      Dim mFrm as frmPartSizes
    '*       mFrm = New frmPartSizes(userMessage, PartsListItems, usePipeReferencePt, prtSizeRqrd, hlpTopic)
    '*       Set other properties
    '*       if mFrm.ShowDialog = DialogResult.OK
    '*           - do something or get the properties of the form etc
    '**************************************************************************
#Region "Properties"
    ''' <summary>
    ''' Settings for the help file so help can be accessed
    ''' </summary>
    ''' <remarks>
    ''' This value must match a section in the CadDrainRef.chm file
    ''' </remarks>
    Public Property HelpTopic As String
    ''' <summary>
    ''' The selection handlers keep these properties current. Read them after ShowDialog returns
    ''' DialogResult.OK.
    ''' </summary>
    Public Property PartListNameToUse As PartsListItem
    Public Property PipeFamilyToUse As PartFamilyItem
    Public Property StructureFamilyToUse As PartFamilyItem
    Public Property PipeSizeToUse As PartSizeItem
    Public Property StructureSizeToUse As PartSizeItem
    Public Property PipeRefPoint As PipeVertexReferencePoint
    Public Property UseForNextFoundSize As Boolean
#End Region
    ''' <summary>
    ''' Create a new instance of this object
    ''' </summary>
    ''' <param name="userMessage"></param>
    ''' <param name="PartListItems"></param>
    ''' <param name="usePipeReferencePt"></param>
    ''' <param name="prtSizeRqrd"></param>
    ''' <param name="hlpTopic">The help topic to use with the ?  to call help for this form</param>
    Public Sub New(ByVal userMessage As String,
                   ByRef PartListItems As List(Of PartsListItem),
                   ByVal usePipeReferencePt As Boolean,
                   ByVal prtSizeRqrd As PartSizeRequired,
                   ByVal hlpTopic As String)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        LabelMessageToUser.Text = userMessage
        HelpTopic = hlpTopic
        ComboBoxPartList.DataSource = PartListItems
        ' This keeps the property in step with the checkbox, which the designer creates checked.
        UseForNextFoundSize = True

        ' Selecting the first part list starts a cascade through the family and size handlers. By
        ' the time the constructor returns, every property already holds a first item without any
        ' user action.
        If ComboBoxPartList.Items.Count > 0 Then
            'Set this to first item - this triggers the 
            ''SelectedIndexChanged event Which calls the code To update the data
            ComboBoxPartList.SelectedIndex = 0
        End If
        'Unlikely to happen but try to be sure we have a fail safe default to both
        Select Case prtSizeRqrd
            ' Both, and any other value, matches no Case, so both groups stay enabled. Disabling a
            ' group only blocks the user; its combos are still filled and its properties still
            ' set.
            Case PartSizeRequired.PipeOnly
                GroupBoxStructureSize.Enabled = False
            Case PartSizeRequired.StructureOnly
                GroupBoxPipeSize.Enabled = False
        End Select
        ' This fires rb_Invert_CheckedChanged, so PipeRefPoint is Invert. Without it the property
        ' would stay at OutsideTop, the enum's zero value.
        rb_Invert.Checked = True
        ' A disabled group still leaves PipeRefPoint at Invert, so callers always get a value.
        GroupBoxVertexElevationReference.Enabled = usePipeReferencePt
    End Sub

#Region "Buttons"
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim obj As Object = cmdHelp
        HelpHelper.ShowHelp(obj, HelpTopic)
        cmdHelp = obj
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' No Close call is needed, because ShowDialog ends once DialogResult is set.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' Setting the DialogResult closes the dialog
        Me.DialogResult = DialogResult.OK
    End Sub
#End Region 'Buttons

#Region "PipeVertexRef"
    ''' <summary>
    ''' Each radio handler runs on uncheck as well as on check and does not test Checked.
    ''' PipeRefPoint holds whichever button's event fired last.
    ''' </summary>
    Private Sub rb_OutsideTop_CheckedChanged(sender As Object, e As EventArgs) Handles rb_OutsideTop.CheckedChanged
        PipeRefPoint = PipeVertexReferencePoint.OutsideTop
    End Sub

    Private Sub rb_Crown_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Crown.CheckedChanged
        PipeRefPoint = PipeVertexReferencePoint.Crown
    End Sub

    Private Sub rb_Centerline_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Centerline.CheckedChanged
        PipeRefPoint = PipeVertexReferencePoint.Centerline
    End Sub

    Private Sub rb_Invert_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Invert.CheckedChanged
        PipeRefPoint = PipeVertexReferencePoint.Invert
    End Sub

    Private Sub rb_OutsideBottom_CheckedChanged(sender As Object, e As EventArgs) Handles rb_OutsideBottom.CheckedChanged
        PipeRefPoint = PipeVertexReferencePoint.OutsideBottom
    End Sub

#End Region 'PipeVertexRef

#Region "SizeChanges"
    ''' <summary>
    ''' Enumeration of what sizes are required
    ''' </summary>
    Public Enum PartSizeRequired
        PipeOnly
        StructureOnly
        Both
    End Enum

    ''' <summary>
    ''' Members are listed top to bottom in the same order as the radio buttons.
    ''' </summary>
    Public Enum PipeVertexReferencePoint
        OutsideTop
        Crown
        Centerline
        Invert
        OutsideBottom
    End Enum

    Private Sub ComboBoxPartList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPartList.SelectedIndexChanged
        ' TryCast gives Nothing when nothing is selected, and this branch then does nothing.
        Dim mParts As PartsListItem = TryCast(ComboBoxPartList.SelectedItem, PartsListItem)
        If Not mParts Is Nothing Then
            PartListNameToUse = mParts
            ComboBoxPipePartFamily.Items.Clear()
            For Each mF As PartFamilyItem In mParts.PipeList
                ComboBoxPipePartFamily.Items.Add(mF)
            Next
            If ComboBoxPipePartFamily.Items.Count > 0 Then
                'Set this to first item - this triggers the 
                ''SelectedIndexChanged event Which calls the code To update the data
                ComboBoxPipePartFamily.SelectedIndex = 0
            Else
                ' Clearing the list raises no event, so the handler is run to empty the pipe choice.
                ComboBoxPipePartFamily_SelectedIndexChanged(ComboBoxPipePartFamily, EventArgs.Empty)
            End If
            ComboBoxStructurePartFamily.Items.Clear()
            For Each mF As PartFamilyItem In mParts.StructureList
                ComboBoxStructurePartFamily.Items.Add(mF)
            Next
            If ComboBoxStructurePartFamily.Items.Count > 0 Then
                'Set this to first item - this triggers the 
                ''SelectedIndexChanged event Which calls the code To update the data
                ComboBoxStructurePartFamily.SelectedIndex = 0
            Else
                ' Clearing the list raises no event, so the handler is run to empty the structure choice.
                ComboBoxStructurePartFamily_SelectedIndexChanged(ComboBoxStructurePartFamily, EventArgs.Empty)
            End If
        End If
    End Sub

    Private Sub ComboBoxPipePartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPipePartFamily.SelectedIndexChanged
        Dim mPrt As PartFamilyItem = TryCast(ComboBoxPipePartFamily.SelectedItem, PartFamilyItem)
        ' A null selection leaves PipeFamilyToUse and the size list empty. An empty size list
        ' selects nothing, so PipeSizeToUse stays empty.
        PipeFamilyToUse = mPrt
        PipeSizeToUse = Nothing
        ComboBoxPipePartSize.Items.Clear()
        If Not mPrt Is Nothing Then
            For Each mSize As PartSizeItem In mPrt.Sizes
                ComboBoxPipePartSize.Items.Add(mSize)
            Next
            If ComboBoxPipePartSize.Items.Count > 0 Then
                'Set this to first item - this triggers the 
                ''SelectedIndexChanged event Which calls the code To update the data
                ComboBoxPipePartSize.SelectedIndex = 0
            End If
        End If
    End Sub

    Private Sub ComboBoxPipePartSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPipePartSize.SelectedIndexChanged
        Dim mP As PartSizeItem = TryCast(ComboBoxPipePartSize.SelectedItem, PartSizeItem)
        PipeSizeToUse = mP
    End Sub

    Private Sub ComboBoxStructurePartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStructurePartFamily.SelectedIndexChanged
        Dim mPrt As PartFamilyItem = TryCast(ComboBoxStructurePartFamily.SelectedItem, PartFamilyItem)
        ' Here a null family is stored as Nothing and the size list is emptied.
        StructureFamilyToUse = mPrt
        StructureSizeToUse = Nothing
        ComboBoxStructurePartSize.Items.Clear()
        If mPrt IsNot Nothing Then
            For Each mSize As PartSizeItem In mPrt.Sizes
                ComboBoxStructurePartSize.Items.Add(mSize)
            Next
        End If
        If ComboBoxStructurePartSize.Items.Count > 0 Then
            'Set this to first item - this triggers the 
            ''SelectedIndexChanged event Which calls the code To update the data
            ComboBoxStructurePartSize.SelectedIndex = 0
        End If
    End Sub

    Private Sub ComboBoxStructurePartSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStructurePartSize.SelectedIndexChanged
        Dim mPrtSiz As PartSizeItem = TryCast(ComboBoxStructurePartSize.SelectedItem, PartSizeItem)
        StructureSizeToUse = mPrtSiz
    End Sub
#End Region 'SizeChanges

    Private Sub CheckBoxUseForNextSize_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxUseForNextSize.CheckedChanged
        UseForNextFoundSize = CheckBoxUseForNextSize.Checked
    End Sub

End Class
