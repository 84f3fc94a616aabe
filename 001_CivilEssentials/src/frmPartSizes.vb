''' <summary>
''' A dialog that collects a parts list choice, pipe and structure families and sizes from it, a
''' pipe vertex reference point and a reuse flag, and exposes each as a public property for the
''' caller to read after it closes. Picking a parts list refills both family boxes, and picking a
''' family refills its size box. Each level selects its first entry, so one choice runs down to a
''' size. Each family handler clears its size property before refilling, so a property is Nothing
''' when its list is empty. The radio buttons and check box write their properties as they change.
''' </summary>
Public Class frmPartSizes

    Public Property HelpTopic As String

    ''' <summary>
    ''' Tells the constructor which size group box stays enabled. Both matches no case there, so
    ''' neither group is disabled.
    ''' </summary>
    Public Enum PartSizeRequired
        PipeOnly
        StructureOnly
        Both
    End Enum

    ''' <summary>
    ''' One value per radio button. Each button's CheckedChanged handler writes its value to
    ''' PipeRefPoint.
    ''' </summary>
    Public Enum PipeVertexReferencePoint
        OutsideTop
        Crown
        Centerline
        Invert
        OutsideBottom
    End Enum
    ''' <summary>
    ''' Outputs filled by the selection handlers. Any of them can be Nothing when the matching list
    ''' is empty or nothing is selected.
    ''' </summary>
    Public Property PartListNameToUse As PartsListItem
    Public Property PipeFamilyToUse As PartFamilyItem
    Public Property StructureFamilyToUse As PartFamilyItem
    Public Property PipeSizeToUse As PartSizeItem
    Public Property StructureSizeToUse As PartSizeItem
    Public Property PipeRefPoint As PipeVertexReferencePoint
    Public Property UseForNextFoundSize As Boolean

    ''' <summary>
    ''' This form is design to show Pipe and Structure sizes in seperate lists.
    ''' User chooses one or the other, one and then the other, or neither (basically how far they want
    ''' this routine to go).
    ''' </summary>
    ''' <param name="userMessage"></param>
    ''' <param name="PartListItems"></param>
    ''' <param name="usePipeReferencePt"></param>
    ''' <param name="prtSizeRqrd"></param>
    ''' <param name="hlpTopic"></param>
    Public Sub New(ByVal userMessage As String, ByRef PartListItems As List(Of PartsListItem), ByVal usePipeReferencePt As Boolean, ByVal prtSizeRqrd As PartSizeRequired, ByVal hlpTopic As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        LabelMessageToUser.Text = userMessage
        HelpTopic = hlpTopic

        ' Fill the list of part lists in the comboBox
        ComboBoxPartList.DataSource = PartListItems

        ' Starts True. After that it changes only when CheckBoxUseForNextSize raises
        ' CheckedChanged.
        UseForNextFoundSize = True

        'Check if library path contains any parts list folders:
        If ComboBoxPartList.Items.Count > 0 Then
            ' Selecting the first parts list fires its handler, which fills the families and sizes
            ' and so the output properties. With no parts lists nothing is selected, and every
            ' output stays Nothing.
            ComboBoxPartList.SelectedIndex = 0
        End If

        ' Disabling a group only greys out its controls. The part list handler still fills that
        ' group's family and size properties.
        Select Case prtSizeRqrd
            Case PartSizeRequired.PipeOnly
                GroupBoxStructureSize.Enabled = False
            Case PartSizeRequired.StructureOnly
                GroupBoxPipeSize.Enabled = False
        End Select

        ' Checking Invert runs its handler, so PipeRefPoint defaults to Invert even when the
        ' reference group is disabled.
        rb_Invert.Checked = True
        GroupBoxVertexElevationReference.Enabled = usePipeReferencePt

    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        HelpHelper.ShowHelp(cmdHelp, HelpTopic)
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Cancel closes explicitly. OK only sets DialogResult, which closes a modal form, and the
        ' caller should read the properties only on OK.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        Me.DialogResult = DialogResult.OK
    End Sub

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
        ' TryCast gives Nothing when nothing is selected. In that case the family boxes and
        ' properties are left as they were.
        Dim thisPartList As PartsListItem = TryCast(ComboBoxPartList.SelectedItem, PartsListItem)
        If thisPartList IsNot Nothing Then
            PartListNameToUse = thisPartList

            'Repopulate Pipe Family ComboBox
            ComboBoxPipePartFamily.Items.Clear()
            For Each pipe As PartFamilyItem In thisPartList.PipeList
                ComboBoxPipePartFamily.Items.Add(pipe)
            Next
            ' If the new part list has no pipe families, nothing is selected. Clearing the list
            ' raises no event, so the handler is run to leave PipeFamilyToUse empty.
            If ComboBoxPipePartFamily.Items.Count > 0 Then ComboBoxPipePartFamily.SelectedIndex = 0 Else ComboBoxPipePartFamily_SelectedIndexChanged(ComboBoxPipePartFamily, EventArgs.Empty)

            'Repopulate Structure Family ComboBox
            ComboBoxStructurePartFamily.Items.Clear()
            For Each [structure] As PartFamilyItem In thisPartList.StructureList
                ComboBoxStructurePartFamily.Items.Add([structure])
            Next
            ' As for pipes, a parts list with no structure families calls the handler directly.
            ' That clears StructureFamilyToUse and StructureSizeToUse rather than keeping values
            ' from the previous list.
            If ComboBoxStructurePartFamily.Items.Count > 0 Then ComboBoxStructurePartFamily.SelectedIndex = 0 Else ComboBoxStructurePartFamily_SelectedIndexChanged(ComboBoxStructurePartFamily, EventArgs.Empty)
        End If

    End Sub

    Private Sub ComboBoxPipePartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPipePartFamily.SelectedIndexChanged
        Dim thisPartFamily As PartFamilyItem = TryCast(ComboBoxPipePartFamily.SelectedItem, PartFamilyItem)

        ' The family is stored even when it is Nothing. The size is reset before refilling, so a
        ' family with no sizes leaves PipeSizeToUse as Nothing instead of a stale size.
        PipeFamilyToUse = thisPartFamily
        PipeSizeToUse = Nothing
        ComboBoxPipePartSize.Items.Clear()
        If thisPartFamily IsNot Nothing Then
            For Each size As PartSizeItem In thisPartFamily.Sizes
                ComboBoxPipePartSize.Items.Add(size)
            Next
            ' Selecting index 0 fires the size handler. For example, a family whose sizes are a
            ' then b sets PipeSizeToUse to a.
            If ComboBoxPipePartSize.Items.Count > 0 Then ComboBoxPipePartSize.SelectedIndex = 0
        End If
    End Sub


    Private Sub ComboBoxPipePartSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPipePartSize.SelectedIndexChanged
        Dim thisPartSize As PartSizeItem = TryCast(ComboBoxPipePartSize.SelectedItem, PartSizeItem)
        PipeSizeToUse = thisPartSize
    End Sub

    Private Sub ComboBoxStructurePartFamily_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStructurePartFamily.SelectedIndexChanged
        Dim thisPartFamily As PartFamilyItem = TryCast(ComboBoxStructurePartFamily.SelectedItem, PartFamilyItem)
        StructureFamilyToUse = thisPartFamily
        ' Reset first for the same reason as the pipe size: an empty or missing family must not
        ' leave the previous structure size behind.
        StructureSizeToUse = Nothing
        ComboBoxStructurePartSize.Items.Clear()

        If thisPartFamily IsNot Nothing Then
            For Each size As PartSizeItem In thisPartFamily.Sizes
                ComboBoxStructurePartSize.Items.Add(size)
            Next
            If ComboBoxStructurePartSize.Items.Count > 0 Then ComboBoxStructurePartSize.SelectedIndex = 0
        End If
    End Sub

    Private Sub ComboBoxStructurePartSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxStructurePartSize.SelectedIndexChanged
        Dim thisPartSize As PartSizeItem = TryCast(ComboBoxStructurePartSize.SelectedItem, PartSizeItem)
        ' TryCast leaves StructureSizeToUse as Nothing when the selection is cleared.
        StructureSizeToUse = thisPartSize
    End Sub

    Private Sub CheckBoxUseForNextSize_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxUseForNextSize.CheckedChanged
        UseForNextFoundSize = CheckBoxUseForNextSize.Checked
    End Sub
End Class
