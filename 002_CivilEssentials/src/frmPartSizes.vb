''' <summary>
''' Dialog that takes a list of parts lists and lets the user pick one, then a pipe family and size,
''' a structure family and size, and a pipe vertex reference point, exposing each choice through the
''' public properties for the caller to read after it closes. Choices cascade: selecting a parts
''' list refills both family boxes, selecting a family refills its size box, and selecting a size
''' sets the matching size property. Choosing index 0 at each level carries the first entry down the
''' chain, so the properties are filled as soon as the constructor selects the first parts list.
''' </summary>
Public Class frmPartSizes

    Public Property HelpTopic As String
    Public Property PartListNameToUse As PartsListItem
    Public Property PipeFamilyToUse As PartFamilyItem
    Public Property StructureFamilyToUse As PartFamilyItem
    Public Property PipeSizeToUse As PartSizeItem
    Public Property StructureSizeToUse As PartSizeItem
    Public Property PipeRefPoint As PipeVertexReferencePoint


    ''' <summary>
    ''' The constructor selects index 0 of the parts list box, which runs the cascade and fills the
    ''' family, size and part list properties before the form is shown.
    ''' </summary>
    Public Sub New(userMessage As String,
                   ByRef PartListItems As List(Of PartsListItem),
                   usePipeReferencePt As Boolean,
                   prtSizeRqrd As PartSizeRequired,
                   hlpTopic As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        'Set the Message label
        Me.LabelMessageToUser.Text = userMessage
        'Store the help topic
        HelpTopic = hlpTopic
        'Fill the parts list combo box
        Me.ComboBoxPartList.DataSource = PartListItems
        ' Starts True whatever the check box shows; the property follows the box only after its
        ' CheckedChanged event fires.
        Me.UseForNextFoundSize = True

        If Me.ComboBoxPartList.Items.Count > 0 Then
            Me.ComboBoxPartList.SelectedIndex = 0
        End If

        'control what elements are shown
        Select Case prtSizeRqrd
            ' This only disables a group box, so the disabled side's combo boxes are still filled
            ' and its properties still set; Both leaves both groups enabled.
            Case PartSizeRequired.PipeOnly
                Me.GroupBoxStructureSize.Enabled = False
            Case PartSizeRequired.StructureOnly
                Me.GroupBoxPipeSize.Enabled = False
        End Select

        'control the default radio button
        Me.rb_Invert.Checked = True
        'adjust the group box if need be
        Me.GroupBoxVertexElevationReference.Enabled = usePipeReferencePt
    End Sub

#Region "Properties"

    Public Enum PartSizeRequired
        PipeOnly
        StructureOnly
        Both
    End Enum

    ''' <summary>
    ''' Until a radio button handler runs, PipeRefPoint holds this enum's first member, OutsideTop.
    ''' </summary>
    Public Enum PipeVertexReferencePoint
        OutsideTop
        Crown
        Centerline
        Invert
        OutsideBottom
    End Enum

    Public Property UseForNextFoundSize As Boolean


#End Region

#Region "Form methods"



    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        ' The help button and the topic given to the constructor are both passed to the helper.
        HelpHelper.ShowHelp(Me.cmdHelp, Me.HelpTopic)
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Setting DialogResult on a form shown with ShowDialog closes it, so no Close call is needed
    ''' here, unlike Cancel.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Each of the five radio button handlers sets PipeRefPoint to one enum member; the constructor
    ''' checks rb_Invert so Invert is the usual starting value.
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

    Private Sub ComboBoxPartList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPartList.SelectedIndexChanged
        Dim SelectedPrtList As PartsListItem = TryCast(Me.ComboBoxPartList.SelectedItem, PartsListItem)
        ' SelectedItem is Nothing when the list is empty or holds another type; the earlier family
        ' and size choices are then kept.
        If SelectedPrtList Is Nothing Then Exit Sub
        'otherwise
        PartListNameToUse = SelectedPrtList
        Me.ComboBoxPipePartFamily.Items.Clear()
        For Each item In SelectedPrtList.PipeList
            Me.ComboBoxPipePartFamily.Items.Add(item)
        Next
        If Me.ComboBoxPipePartFamily.Items.Count > 0 Then
            Me.ComboBoxPipePartFamily.SelectedIndex = 0
        Else
            ' Clearing the list raises no event, so the handler is run to empty the pipe choice.
            ComboBoxPipePartFamily_SelectedIndexChanged(Me.ComboBoxPipePartFamily, EventArgs.Empty)
        End If

        Me.ComboBoxStructurePartFamily.Items.Clear()
        For Each item In SelectedPrtList.StructureList
            Me.ComboBoxStructurePartFamily.Items.Add(item)
        Next
        If Me.ComboBoxStructurePartFamily.Items.Count > 0 Then
            Me.ComboBoxStructurePartFamily.SelectedIndex = 0
        Else
            ' Clearing the list raises no event, so the handler is run to empty the structure choice.
            ComboBoxStructurePartFamily_SelectedIndexChanged(Me.ComboBoxStructurePartFamily, EventArgs.Empty)
        End If

    End Sub

    ''' <summary>
    ''' For example, picking a family with sizes A and B fills the size box with A and B, and
    ''' selecting index 0 makes PipeSizeToUse A through the size handler.
    ''' </summary>
    Private Sub ComboBoxPipePartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPipePartFamily.SelectedIndexChanged
        Dim SelectedItem As PartFamilyItem = TryCast(Me.ComboBoxPipePartFamily.SelectedItem, PartFamilyItem)
        ' A Nothing selection leaves PipeFamilyToUse, PipeSizeToUse and the pipe size list empty.
        PipeFamilyToUse = SelectedItem
        ' Cleared first so a family with no sizes never leaves a size from the previous family
        ' behind.
        PipeSizeToUse = Nothing
        Me.ComboBoxPipePartSize.Items.Clear()
        If SelectedItem IsNot Nothing Then
            For Each item In SelectedItem.Sizes
                Me.ComboBoxPipePartSize.Items.Add(item)
            Next
            If Me.ComboBoxPipePartSize.Items.Count > 0 Then
                Me.ComboBoxPipePartSize.SelectedIndex = 0
            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs on each size change, including the index 0 selection made by the family handler.
    ''' </summary>
    Private Sub ComboBoxPipePartSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPipePartSize.SelectedIndexChanged
        Dim SelectedItem As PartSizeItem = TryCast(Me.ComboBoxPipePartSize.SelectedItem, PartSizeItem)
        PipeSizeToUse = SelectedItem

    End Sub

    ''' <summary>
    ''' Structure counterpart of the pipe family handler; the early exit after clearing leaves
    ''' StructureSizeToUse and the size box empty when no family is selected.
    ''' </summary>
    Private Sub ComboBoxStructurePartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStructurePartFamily.SelectedIndexChanged
        Dim SelectedItem As PartFamilyItem = TryCast(Me.ComboBoxStructurePartFamily.SelectedItem, PartFamilyItem)
        StructureFamilyToUse = SelectedItem
        StructureSizeToUse = Nothing
        Me.ComboBoxStructurePartSize.Items.Clear()
        If SelectedItem Is Nothing Then Exit Sub
        For Each item In SelectedItem.Sizes
            Me.ComboBoxStructurePartSize.Items.Add(item)
        Next
        If Me.ComboBoxStructurePartSize.Items.Count > 0 Then
            Me.ComboBoxStructurePartSize.SelectedIndex = 0
        End If


    End Sub

    Private Sub ComboBoxStructurePartSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStructurePartSize.SelectedIndexChanged
        Dim SelectedItem As PartSizeItem = TryCast(Me.ComboBoxStructurePartSize.SelectedItem, PartSizeItem)
        StructureSizeToUse = SelectedItem
    End Sub

    ''' <summary>
    ''' Keeps UseForNextFoundSize in step with the check box once the user changes it.
    ''' </summary>
    Private Sub CheckBoxUseForNextSize_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxUseForNextSize.CheckedChanged
        Me.UseForNextFoundSize = Me.CheckBoxUseForNextSize.Checked
    End Sub


#End Region

End Class
