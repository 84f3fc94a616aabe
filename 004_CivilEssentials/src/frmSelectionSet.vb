' A Civil 3D dialog that collects selection criteria and hands them to the shared
' SelectionSetHelper, which holds the state the form reads and writes. Each Pick checkbox turns on
' one criterion flag in the helper and enables its search text box. Typing in a box records that
' box in TextBoxesChanged. The List, Pick, Analyze and OK buttons pass the form to the helper, run
' a lookup or the selection, and where needed refresh the boxes. A separate path builds a
' SelectionSet from the COGO points of a chosen point group, and GetSelection returns it
' afterwards.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class frmSelectionSet

    ''' <summary>
    ''' Five ObjectIds (indexes 0 to 4), returned as-is by GetPtID.
    ''' </summary>
    Private PtID(4) As ObjectId
    ''' <summary>
    ''' Selection built by PointGrps_SelectionChanged; stays Nothing until a point group with at
    ''' least one point has been processed.
    ''' </summary>
    Private ssGrp As SelectionSet

    ''' <summary>
    ''' Help file path given to HelpHelper.ShowHelp when the Help button is clicked; the constructor
    ''' sets it.
    ''' </summary>
    Public Property HelpFile() As String
        Get
            Return _HelpFile
        End Get
        Set(ByVal value As String)
            _HelpFile = value
        End Set
    End Property
    Private _HelpFile As String
    ''' <summary>
    ''' TextBoxesChanged is created here, and every TextChanged handler calls Contains and Add on
    ''' it, so those handlers depend on this assignment.
    ''' </summary>
    Public Sub New(ByVal hlpFile As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' store the help file
        Me.HelpFile = hlpFile
        TextBoxesChanged = New List(Of TextBox)

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Opens each alignment of the active civil document for read inside a read-only transaction;
    ''' the Using block ends the transaction when the loop finishes.
    ''' </summary>
    Private Sub AlignmentList_DropDownOpened(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ndDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

        ' Get a reference to the active AutoCAD drawing
        ' begin transaction
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Using acT As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            Dim AlignmentCollection As ObjectIdCollection = ndDoc.GetAlignmentIds()
            Dim Alignments As List(Of String) = New List(Of String)
            For Each AlignmentId As ObjectId In AlignmentCollection
                Dim Ali As Autodesk.Civil.DatabaseServices.Alignment = acT.GetObject(AlignmentId, OpenMode.ForRead)
            Next
        End Using

    End Sub
    ''' <summary>
    ''' Walks the document's COGO point collection and opens each point for read within the
    ''' transaction started just above.
    ''' </summary>
    Private Sub CogoPts_DropDownOpened(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ndDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        ' Get a reference to the active AutoCAD drawing
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        ' begin transaction
        Using acT As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

            Dim CogoPointCollection As Autodesk.Civil.DatabaseServices.CogoPointCollection = ndDoc.CogoPoints
            Dim CogoPts As List(Of String) = New List(Of String)
            For Each CogoPointId As ObjectId In CogoPointCollection
                Dim CogoPt As DBObject = CogoPointId.GetObject(OpenMode.ForRead)
            Next
        End Using

    End Sub
    ''' <summary>
    ''' Opens each point group of the active civil document for read inside its own transaction.
    ''' </summary>
    Private Sub PointGrps_DropDownOpened(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ndDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

        ' Get a reference to the active AutoCAD drawing
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        ' begin transaction
        Using acT As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

            Dim PointGroupCollection As Autodesk.Civil.DatabaseServices.PointGroupCollection = ndDoc.PointGroups
            For Each PointGroupId As ObjectId In PointGroupCollection
                Dim PointsGrp As DBObject = PointGroupId.GetObject(OpenMode.ForRead)

            Next
        End Using

    End Sub
    ''' <summary>
    ''' Late-bound handler: sender must expose SelectedItem, whose text names the point group to
    ''' look up in the document's PointGroups.
    ''' </summary>
    Friend Sub PointGrps_SelectionChanged(ByVal sender As Object)
        Dim ndDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

        ' Get a reference to the active AutoCAD drawing
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        ' begin transaction
        Using acT As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

            Dim PointGroupCollection As Autodesk.Civil.DatabaseServices.PointGroupCollection = ndDoc.PointGroups
            ' CStr turns the selected item into the point group name used as the key into
            ' PointGroupCollection.Item.
            Dim PointsGrp As Autodesk.Civil.DatabaseServices.PointGroup = acT.GetObject(PointGroupCollection.Item(CStr(sender.SelectedItem)), OpenMode.ForRead)
            Dim objIDs As ObjectIdCollection = New ObjectIdCollection
            Dim query As Autodesk.Civil.DatabaseServices.StandardPointGroupQuery = New Autodesk.Civil.DatabaseServices.StandardPointGroupQuery

            Dim RwPtCollection As Autodesk.Civil.DatabaseServices.CogoPointCollection = ndDoc.CogoPoints
            ' GetPointNumbers returns the group's point numbers; each is mapped back to a COGO
            ' point ObjectId through the document's point collection.
            Dim pNums() As System.UInt32 = PointsGrp.GetPointNumbers
            For Each PNum As System.UInt32 In pNums
                objIDs.Add(RwPtCollection.GetPointByPointNumber(PNum))
                ' The array is resized to the current id count and ssGrp is rebuilt on every pass,
                ' so after the last number it holds every point so far: a group with points 1, 5
                ' and 9 ends with a three-entry set. If the group has no points, ssGrp keeps its
                ' previous value.
                Dim myObjectIDs(objIDs.Count - 1) As ObjectId
                objIDs.CopyTo(myObjectIDs, 0)
                ssGrp = SelectionSet.FromObjectIds(myObjectIDs)
            Next

        End Using
    End Sub
    ''' <summary>
    ''' Returns the set from the most recent point-group selection, or Nothing if none has been
    ''' built yet.
    ''' </summary>
    Public Function GetSelection() As SelectionSet
        Return ssGrp
    End Function
    ''' <summary>
    ''' Returns the field's own array reference, so changes a caller makes to the elements are seen
    ''' by this form too.
    ''' </summary>
    Public Function GetPtID() As ObjectId()
        Return PtID
    End Function

    ''' <summary>
    ''' Closes the form without setting DialogResult.
    ''' </summary>
    Private Sub button2_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Me.Close()

    End Sub

    ''' <summary>
    ''' Each Pick checkbox handler follows the same pattern: copy the checked state into the
    ''' matching SelectionSetHelper flag, enable or disable the paired search box, then recompute
    ''' whether the Pick button is usable.
    ''' </summary>
    Private Sub CheckBoxPickObject_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickObject.CheckedChanged
        SelectionSetHelper.ShouldPickObjectName = Me.CheckBoxPickObject.Checked
        Me.TextBoxSearchObjects.Enabled = Me.CheckBoxPickObject.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickLayer_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickLayer.CheckedChanged
        SelectionSetHelper.ShouldPickLayerName = Me.CheckBoxPickLayer.Checked
        Me.TextBoxSearchLayers.Enabled = Me.CheckBoxPickLayer.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickBlock_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickBlock.CheckedChanged
        SelectionSetHelper.ShouldPickBlockName = Me.CheckBoxPickBlock.Checked
        Me.TextBoxSearchBlocks.Enabled = Me.CheckBoxPickBlock.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickTextStyle_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickTextStyle.CheckedChanged
        SelectionSetHelper.ShouldPickTextStyle = Me.CheckBoxPickTextStyle.Checked
        Me.TextBoxSearchTextStyles.Enabled = Me.CheckBoxPickTextStyle.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickDimensionStyle_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickDimensionStyle.CheckedChanged
        SelectionSetHelper.ShouldPickDimensionStyle = Me.CheckBoxPickDimensionStyle.Checked
        Me.TextBoxSearchDimensionStyles.Enabled = Me.CheckBoxPickDimensionStyle.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickColor_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickColor.CheckedChanged
        SelectionSetHelper.ShouldPickColor = Me.CheckBoxPickColor.Checked
        Me.TextBoxSearchColors.Enabled = Me.CheckBoxPickColor.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickLinetype_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickLinetype.CheckedChanged
        SelectionSetHelper.ShouldPickLinetype = Me.CheckBoxPickLinetype.Checked
        Me.TextBoxSearchLinetypes.Enabled = Me.CheckBoxPickLinetype.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickElevation_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickElevation.CheckedChanged
        SelectionSetHelper.ShouldPickElevation = Me.CheckBoxPickElevation.Checked
        Me.TextBoxSearchElevations.Enabled = Me.CheckBoxPickElevation.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickDescription_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickDescription.CheckedChanged
        SelectionSetHelper.ShouldPickDescription = Me.CheckBoxPickDescription.Checked
        Me.TextBoxSearchDescriptions.Enabled = Me.CheckBoxPickDescription.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickRawDescription_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickRawDescription.CheckedChanged
        SelectionSetHelper.ShouldPickRawDescription = Me.CheckBoxPickRawDescription.Checked
        Me.TextBoxSearchRawDescriptions.Enabled = Me.CheckBoxPickRawDescription.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickName_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickName.CheckedChanged
        SelectionSetHelper.ShouldPickName = Me.CheckBoxPickName.Checked
        Me.TextBoxSearchNames.Enabled = Me.CheckBoxPickName.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickNumber_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickNumber.CheckedChanged
        SelectionSetHelper.ShouldPickNumber = Me.CheckBoxPickNumber.Checked
        Me.TextBoxSearchNumbers.Enabled = Me.CheckBoxPickNumber.Checked
        ShouldPickerBeChecked()
    End Sub

    ''' <summary>
    ''' Enables ButtonPickObjects while at least one of the twelve Pick checkboxes is checked.
    ''' Unchecking the last one, for example Layer when it alone was on, disables the button. Every
    ''' CheckedChanged handler calls this, so the button tracks the boxes.
    ''' </summary>
    Private Sub ShouldPickerBeChecked()
        Me.ButtonPickObjects.Enabled = Me.CheckBoxPickBlock.Checked Or
            Me.CheckBoxPickColor.Checked Or
            Me.CheckBoxPickDescription.Checked Or
            Me.CheckBoxPickDimensionStyle.Checked Or
            Me.CheckBoxPickElevation.Checked Or
            Me.CheckBoxPickLayer.Checked Or
            Me.CheckBoxPickLinetype.Checked Or
            Me.CheckBoxPickName.Checked Or
            Me.CheckBoxPickNumber.Checked Or
            Me.CheckBoxPickObject.Checked Or
            Me.CheckBoxPickRawDescription.Checked Or
            Me.CheckBoxPickTextStyle.Checked
    End Sub

    ''' <summary>
    ''' Same three-step order as the List buttons: give the helper this form before the lookup, run
    ''' the helper's object-property pick, then give it the form again through UpdateTextBoxes.
    ''' </summary>
    Private Sub ButtonPickObjects_Click(sender As Object, e As EventArgs) Handles ButtonPickObjects.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)
        SelectionSetHelper.GetObjectProperties()
        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        HelpHelper.ShowHelp(Me.cmdHelp, Me.HelpFile)
    End Sub

    ''' <summary>
    ''' Each List button repeats the pattern above, differing only in which SelectionSetHelper
    ''' lookup runs between the two calls that take this form.
    ''' </summary>
    Private Sub ButtonListObject_Click(sender As Object, e As EventArgs) Handles ButtonListObject.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)
        SelectionSetHelper.GetObjectsFromUser()
        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub

    Private Sub ButtonListColors_Click(sender As Object, e As EventArgs) Handles ButtonListColors.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)
        SelectionSetHelper.GetColorFromUser()
        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub

    Private Sub ButtonListLinetypes_Click(sender As Object, e As EventArgs) Handles ButtonListLinetypes.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)
        SelectionSetHelper.GetLinetypeFromUser()
        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub

    Private Sub ButtonListLayers_Click(sender As Object, e As EventArgs) Handles ButtonListLayers.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)
        SelectionSetHelper.GetLayersFromUser()
        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub

    Private Sub ButtonListBlocks_Click(sender As Object, e As EventArgs) Handles ButtonListBlocks.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)
        SelectionSetHelper.GetBlocksFromUser()
        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub

    Private Sub ButtonListTextStyles_Click(sender As Object, e As EventArgs) Handles ButtonListTextStyles.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)
        SelectionSetHelper.GetTextStylesFromUser()
        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub

    Private Sub ButtonListDimensionStyles_Click(sender As Object, e As EventArgs) Handles ButtonListDimensionStyles.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)
        SelectionSetHelper.GetDimStylesFromUser()
        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub
    Private Sub ButtonListNames_Click(sender As Object, e As EventArgs) Handles ButtonListNames.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)
        SelectionSetHelper.GetNamesFromUser()
        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub

    ''' <summary>
    ''' Shows the string SelectObjectsFromCriteria returns in LabelResults, then calls Activate to
    ''' bring this form forward again after the selection runs.
    ''' </summary>
    Private Sub ButtonAnalyze_Click(sender As Object, e As EventArgs) Handles ButtonAnalyze.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)
        Me.LabelResults.Text = SelectionSetHelper.SelectObjectsFromCriteria
        Me.Activate()
    End Sub

    ''' <summary>
    ''' Search boxes whose text has changed; each box appears at most once because every TextChanged
    ''' handler checks Contains before Add. The helper receives the whole form through
    ''' UpdateTextBoxesFromChanges.
    ''' </summary>
    Property TextBoxesChanged As List(Of TextBox)

    ''' <summary>
    ''' All eleven TextChanged handlers work the same way, so editing a box several times still
    ''' leaves one entry for it.
    ''' </summary>
    Private Sub TextBoxSearchObjects_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchObjects.TextChanged
        If Not TextBoxesChanged.Contains(TextBoxSearchObjects) Then
            TextBoxesChanged.Add(TextBoxSearchObjects)
        End If
    End Sub

    Private Sub TextBoxSearchLayers_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchLayers.TextChanged
        If Not TextBoxesChanged.Contains(TextBoxSearchLayers) Then
            TextBoxesChanged.Add(TextBoxSearchLayers)
        End If
    End Sub

    Private Sub TextBoxSearchBlocks_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchBlocks.TextChanged
        If Not TextBoxesChanged.Contains(TextBoxSearchBlocks) Then
            TextBoxesChanged.Add(TextBoxSearchBlocks)
        End If
    End Sub

    Private Sub TextBoxSearchTextStyles_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchTextStyles.TextChanged
        If Not TextBoxesChanged.Contains(TextBoxSearchTextStyles) Then
            TextBoxesChanged.Add(TextBoxSearchTextStyles)
        End If
    End Sub

    Private Sub TextBoxSearchDimensionStyles_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchDimensionStyles.TextChanged
        If Not TextBoxesChanged.Contains(TextBoxSearchDimensionStyles) Then
            TextBoxesChanged.Add(TextBoxSearchDimensionStyles)
        End If
    End Sub

    Private Sub TextBoxSearchColors_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchColors.TextChanged
        If Not TextBoxesChanged.Contains(TextBoxSearchColors) Then
            TextBoxesChanged.Add(TextBoxSearchColors)
        End If
    End Sub

    Private Sub TextBoxSearchLinetypes_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchLinetypes.TextChanged
        If Not TextBoxesChanged.Contains(TextBoxSearchLinetypes) Then
            TextBoxesChanged.Add(TextBoxSearchLinetypes)
        End If
    End Sub

    Private Sub TextBoxSearchElevations_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchElevations.TextChanged
        If Not TextBoxesChanged.Contains(TextBoxSearchElevations) Then
            TextBoxesChanged.Add(TextBoxSearchElevations)
        End If
    End Sub

    Private Sub TextBoxSearchDescriptions_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchDescriptions.TextChanged
        If Not TextBoxesChanged.Contains(TextBoxSearchDescriptions) Then
            TextBoxesChanged.Add(TextBoxSearchDescriptions)
        End If
    End Sub
    Private Sub TextBoxSearchRawDescriptions_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchRawDescriptions.TextChanged
        If Not TextBoxesChanged.Contains(TextBoxSearchRawDescriptions) Then
            TextBoxesChanged.Add(TextBoxSearchRawDescriptions)
        End If
    End Sub
    Private Sub TextBoxSearchNames_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchNames.TextChanged
        If Not TextBoxesChanged.Contains(TextBoxSearchNames) Then
            TextBoxesChanged.Add(TextBoxSearchNames)
        End If
    End Sub

    Private Sub TextBoxSearchNumbers_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchNumbers.TextChanged
        If Not TextBoxesChanged.Contains(TextBoxSearchNumbers) Then
            TextBoxesChanged.Add(TextBoxSearchNumbers)
        End If
    End Sub

    ''' <summary>
    ''' Cancel sets the dialog result before closing, so a caller that shows the form modally sees
    ''' Cancel.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' OK runs the same selection as Analyze but ignores its result text, then closes with
    ''' DialogResult.OK.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)
        SelectionSetHelper.SelectObjectsFromCriteria()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub

    ''' <summary>
    ''' Double-clicking Label1 toggles the label between "(and)" and "(or)" and sets
    ''' SelectionSetHelper.UseOrBetweenCriteria to match. Under Option Compare Text the check
    ''' ignores case, so "(AND)" also switches to "(or)". Any other text resets the label to "(and)"
    ''' with the flag False.
    ''' </summary>
    Private Sub Label1_DoubleClick(sender As Object, e As EventArgs) Handles Label1.DoubleClick
        If Me.Label1.Text = "(and)" Then
            Me.Label1.Text = "(or)"
            SelectionSetHelper.UseOrBetweenCriteria = True
        Else
            Me.Label1.Text = "(and)"
            SelectionSetHelper.UseOrBetweenCriteria = False
        End If
    End Sub
End Class
