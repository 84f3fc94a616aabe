' Backs a Civil 3D selection dialog where check boxes choose which properties (object, layer,
' block, text and dimension style, color, linetype, elevation, description, raw description, name,
' number) take part in a search, and buttons pass the work to the shared SelectionSetHelper, whose
' flags outlive the form. Edits to the search boxes are recorded in TextBoxesChanged, and the
' helper-driven handlers call UpdateTextBoxesFromChanges(Me) before the helper action. A separate
' path builds a SelectionSet from the COGO points of a chosen point group, which the caller reads
' back through GetSelection. Double-clicking Label1 switches the helper between AND and OR
' combination of the criteria.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices

Public Class frmSelectionSet
#Region "Class Variables"
''' <summary>
''' Set built by PointGrps_SelectionChanged and handed out by GetSelection; it stays Nothing until a
''' point group with at least one point has been chosen, and keeps its last value if a later group
''' has no points.
''' </summary>
Private ssGrp As SelectionSet
    ''' <summary>
    ''' VB array bounds are upper bounds, so this holds five ids at indices 0 through 4; GetPtID
    ''' returns this same array object, not a copy.
    ''' </summary>
    Private PtID(4) As ObjectId
#End Region

#Region "Class Properties"
    Public Property HelpFile As String
#End Region

#Region "Init"
    ''' <summary>
    ''' Stores the help path used by cmdHelp_Click and creates the empty TextBoxesChanged list that
    ''' every TextChanged handler appends to.
    ''' </summary>
    Public Sub New(ByVal hlpFile As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.HelpFile = hlpFile
        TextBoxesChanged = New List(Of TextBox)
    End Sub
#End Region

    ''' <summary>
    ''' Reads the alignment ids of the active Civil document and opens each one for read inside one
    ''' transaction; DirectCast throws if an id does not resolve to an Alignment, and the
    ''' transaction is disposed at End Using without a commit.
    ''' </summary>
    Private Sub AlignmentList_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            'Get the collection of alignments
            Dim allAlignments As ObjectIdCollection = civDoc.GetAlignmentIds()

            Dim names As List(Of String) = New List(Of String)

            ' Cycle through the alignments
            For Each id As ObjectId In allAlignments
                Dim na As Alignment = DirectCast(tr.GetObject(id, OpenMode.ForRead), Alignment)
                Try
                Catch
                End Try
            Next

        End Using
    End Sub
    ''' <summary>
    ''' Walks every COGO point id in the active document; id.GetObject relies on the transaction
    ''' started below being the top transaction, and TryCast gives Nothing rather than throwing for
    ''' an object that is not a CogoPoint.
    ''' </summary>
    Private Sub CogoPts_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            'Get the collection of COGO points
            Dim allpoints As CogoPointCollection = civDoc.CogoPoints

            Dim names As List(Of String) = New List(Of String)

            ' Cycle through the points
            For Each id As ObjectId In allpoints
                Dim np As CogoPoint = TryCast(id.GetObject(OpenMode.ForRead), CogoPoint)

                Try
                Catch

                End Try

            Next

        End Using
    End Sub
    ''' <summary>
    ''' Walks the point groups of the active document the same way, opening each for read inside one
    ''' uncommitted transaction.
    ''' </summary>
    Private Sub PointGrps_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            'Get the collection of point groups
            Dim allPointGrp As PointGroupCollection = civDoc.PointGroups

            ' Cycle through the groups
            For Each id In allPointGrp
                Dim pt As PointGroup = TryCast(id.GetObject(OpenMode.ForRead), PointGroup)

                Try
                Catch

                End Try

            Next

        End Using
    End Sub
    ''' <summary>
    ''' Turns the point group named by the sender's selected item into a SelectionSet of its COGO
    ''' points, stored in ssGrp for GetSelection.
    ''' </summary>
    Friend Sub PointGrps_SelectionChanged(sender As Object)

        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim allPointGrp As Autodesk.Civil.DatabaseServices.PointGroupCollection
        Dim selectedPointGrp As Autodesk.Civil.DatabaseServices.PointGroup
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            allPointGrp = civDoc.PointGroups
            ' sender is typed Object, so SelectedItem is resolved by late binding; the sender must
            ' expose that member, and its text must match an existing point group name, since it
            ' is used as the key into PointGroups.
            selectedPointGrp = tr.GetObject(allPointGrp.Item(CStr(sender.SelectedItem)), OpenMode.ForRead)

            Dim newDGCoPts As ObjectIdCollection = New ObjectIdCollection()
            Dim sQuery As StandardPointGroupQuery = New StandardPointGroupQuery()
            Dim ptCoPoints As CogoPointCollection = civDoc.CogoPoints

            ' Each point number is mapped to its COGO point id and the set is rebuilt from the
            ' whole collection on every pass, so the last pass wins; for a group holding points
            ' 101, 102 and 105, ssGrp ends with three ids, and a group with no numbers never
            ' enters the loop.
            For Each Pnum As UInteger In selectedPointGrp.GetPointNumbers
                newDGCoPts.Add(ptCoPoints.GetPointByPointNumber(Pnum))
                ' An upper bound of Count - 1 gives exactly Count slots, for example 3 slots when
                ' three ids have been gathered, so CopyTo fills the array with none left empty.
                Dim ids(newDGCoPts.Count - 1) As ObjectId
                newDGCoPts.CopyTo(ids, 0)
                ssGrp = SelectionSet.FromObjectIds(ids)
            Next

        End Using
    End Sub

#Region "returns array to main command"
    ''' <summary>
    ''' Hands the caller the set built from the last chosen point group, or Nothing if none was
    ''' built.
    ''' </summary>
    Public Function GetSelection() As SelectionSet
        Return ssGrp
    End Function
    ' gets selected points group for Main File
    Public Function GetPtID() As ObjectId()
        Return PtID
    End Function

#End Region

#Region "code needed to pick objects..."
    Private Sub button2_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Every check box handler follows this pattern: copy the checked state to the matching
    ''' SelectionSetHelper flag, enable the paired search box only while checked, then recompute
    ''' whether the pick button may be used.
    ''' </summary>
    Private Sub CheckBoxPickObject_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickObject.CheckedChanged
        SelectionSetHelper.ShouldPickObjectName = CheckBoxPickObject.Checked
        TextBoxSearchObjects.Enabled = CheckBoxPickObject.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickLayer_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickLayer.CheckedChanged
        SelectionSetHelper.ShouldPickLayerName = CheckBoxPickLayer.Checked
        TextBoxSearchLayers.Enabled = CheckBoxPickLayer.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickBlock_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickBlock.CheckedChanged
        SelectionSetHelper.ShouldPickBlockName = CheckBoxPickBlock.Checked
        TextBoxSearchBlocks.Enabled = CheckBoxPickBlock.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickTextStyle_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickTextStyle.CheckedChanged
        SelectionSetHelper.ShouldPickTextStyle = CheckBoxPickTextStyle.Checked
        TextBoxSearchTextStyles.Enabled = CheckBoxPickTextStyle.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickDimensionStyle_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickDimensionStyle.CheckedChanged
        SelectionSetHelper.ShouldPickDimensionStyle = CheckBoxPickDimensionStyle.Checked
        TextBoxSearchDimensionStyles.Enabled = CheckBoxPickDimensionStyle.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickColor_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickColor.CheckedChanged
        SelectionSetHelper.ShouldPickColor = CheckBoxPickColor.Checked
        TextBoxSearchColors.Enabled = CheckBoxPickColor.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickLinetype_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickLinetype.CheckedChanged
        SelectionSetHelper.ShouldPickLinetype = CheckBoxPickLinetype.Checked
        TextBoxSearchLinetypes.Enabled = CheckBoxPickLinetype.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickElevation_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickElevation.CheckedChanged
        SelectionSetHelper.ShouldPickElevation = CheckBoxPickElevation.Checked
        TextBoxSearchElevations.Enabled = CheckBoxPickElevation.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickDescription_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickDescription.CheckedChanged
        SelectionSetHelper.ShouldPickDescription = CheckBoxPickDescription.Checked
        TextBoxSearchDescriptions.Enabled = CheckBoxPickDescription.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickRawDescription_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickRawDescription.CheckedChanged
        SelectionSetHelper.ShouldPickRawDescription = CheckBoxPickRawDescription.Checked
        TextBoxSearchRawDescriptions.Enabled = CheckBoxPickRawDescription.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickName_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickName.CheckedChanged
        SelectionSetHelper.ShouldPickName = CheckBoxPickName.Checked
        TextBoxSearchNames.Enabled = CheckBoxPickName.Checked
        ShouldPickerBeChecked()
    End Sub

    Private Sub CheckBoxPickNumber_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPickNumber.CheckedChanged
        SelectionSetHelper.ShouldPickNumber = CheckBoxPickNumber.Checked
        TextBoxSearchNumbers.Enabled = CheckBoxPickNumber.Checked
        ShouldPickerBeChecked()
    End Sub

    ''' <summary>
    ''' The pick button is enabled when at least one of the twelve criterion check boxes is checked;
    ''' clearing the last one disables it again.
    ''' </summary>
    Private Sub ShouldPickerBeChecked()
        Me.ButtonPickObjects.Enabled = (CheckBoxPickBlock.Checked Or _
                                      CheckBoxPickColor.Checked Or _
                                      CheckBoxPickDescription.Checked Or _
                                      CheckBoxPickDimensionStyle.Checked Or _
                                      CheckBoxPickElevation.Checked Or _
                                      CheckBoxPickLayer.Checked Or _
                                      CheckBoxPickLinetype.Checked Or _
                                      CheckBoxPickName.Checked Or _
                                      CheckBoxPickNumber.Checked Or _
                                      CheckBoxPickObject.Checked Or _
                                      CheckBoxPickRawDescription.Checked Or _
                                      CheckBoxPickTextStyle.Checked)
    End Sub

    ''' <summary>
    ''' Pending text box edits are passed to the helper first, then object properties are gathered,
    ''' and the boxes are refreshed from the helper afterwards.
    ''' </summary>
    Private Sub ButtonPickObjects_Click(sender As Object, e As EventArgs) Handles ButtonPickObjects.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)
        SelectionSetHelper.GetObjectProperties()
        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub
#End Region

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        HelpHelper.ShowHelp(Me.cmdHelp, Me.HelpFile)
    End Sub

#Region "get options from list..."
    ''' <summary>
    ''' Each list button uses the same three steps as the pick button: push pending edits, let the
    ''' helper ask the user for values of one kind, then refresh the boxes.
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
#End Region

#Region "analyze criteria"
    ''' <summary>
    ''' The helper's returned text is shown in LabelResults, and Activate brings this form back to
    ''' the foreground after the helper call.
    ''' </summary>
    Private Sub ButtonAnalyze_Click(sender As Object, e As EventArgs) Handles ButtonAnalyze.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)
        Me.LabelResults.Text = SelectionSetHelper.SelectObjectsFromCriteria()
        Me.Activate()
    End Sub
#End Region

#Region "textboxes changed..."
    ''' <summary>
    ''' Text boxes edited since creation, each listed at most once, read by the helper through the
    ''' form passed to UpdateTextBoxesFromChanges.
    ''' </summary>
    Public Property TextBoxesChanged As List(Of TextBox)

    Private Sub TextBoxSearchObjects_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchObjects.TextChanged
        ' The Contains check keeps the list free of duplicates: typing five characters into a box
        ' raises five TextChanged events but adds that box once.
        If TextBoxesChanged.Contains(Me.TextBoxSearchObjects) = False Then TextBoxesChanged.Add(Me.TextBoxSearchObjects)
    End Sub
    Private Sub TextBoxSearchLayers_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchLayers.TextChanged
        If TextBoxesChanged.Contains(Me.TextBoxSearchLayers) = False Then TextBoxesChanged.Add(Me.TextBoxSearchLayers)
    End Sub
    Private Sub TextBoxSearchBlocks_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchBlocks.TextChanged
        If TextBoxesChanged.Contains(Me.TextBoxSearchBlocks) = False Then TextBoxesChanged.Add(Me.TextBoxSearchBlocks)
    End Sub
    Private Sub TextBoxSearchTextStyles_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchTextStyles.TextChanged
        If TextBoxesChanged.Contains(Me.TextBoxSearchTextStyles) = False Then TextBoxesChanged.Add(Me.TextBoxSearchTextStyles)
    End Sub
    Private Sub TextBoxSearchDimensionStyles_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchDimensionStyles.TextChanged
        If TextBoxesChanged.Contains(Me.TextBoxSearchDimensionStyles) = False Then TextBoxesChanged.Add(Me.TextBoxSearchDimensionStyles)
    End Sub
    Private Sub TextBoxSearchColors_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchColors.TextChanged
        If TextBoxesChanged.Contains(Me.TextBoxSearchColors) = False Then TextBoxesChanged.Add(Me.TextBoxSearchColors)
    End Sub
    Private Sub TextBoxSearchLinetypes_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchLinetypes.TextChanged
        If TextBoxesChanged.Contains(Me.TextBoxSearchLinetypes) = False Then TextBoxesChanged.Add(Me.TextBoxSearchLinetypes)
    End Sub
    Private Sub TextBoxSearchElevations_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchElevations.TextChanged
        If TextBoxesChanged.Contains(Me.TextBoxSearchElevations) = False Then TextBoxesChanged.Add(Me.TextBoxSearchElevations)
    End Sub
    Private Sub TextBoxSearchDescriptions_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchDescriptions.TextChanged
        If TextBoxesChanged.Contains(Me.TextBoxSearchDescriptions) = False Then TextBoxesChanged.Add(Me.TextBoxSearchDescriptions)
    End Sub
    Private Sub TextBoxSearchRawDescriptions_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchRawDescriptions.TextChanged
        If TextBoxesChanged.Contains(Me.TextBoxSearchRawDescriptions) = False Then TextBoxesChanged.Add(Me.TextBoxSearchRawDescriptions)
    End Sub
    Private Sub TextBoxSearchNames_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchNames.TextChanged
        If TextBoxesChanged.Contains(Me.TextBoxSearchNames) = False Then TextBoxesChanged.Add(Me.TextBoxSearchNames)
    End Sub
    Private Sub TextBoxSearchNumbers_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchNumbers.TextChanged
        If TextBoxesChanged.Contains(Me.TextBoxSearchNumbers) = False Then TextBoxesChanged.Add(Me.TextBoxSearchNumbers)
    End Sub
#End Region

#Region "OK / Cancel hit..."
    ''' <summary>
    ''' Setting DialogResult before closing lets a caller that used ShowDialog see Cancel.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Pending edits are pushed and the criteria are applied before the form closes with OK; the
    ''' text returned by SelectObjectsFromCriteria is not shown here, unlike in ButtonAnalyze_Click.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)
        SelectionSetHelper.SelectObjectsFromCriteria()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
#End Region

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub

    ''' <summary>
    ''' Toggles the label and the helper flag together, so the displayed word always matches
    ''' UseOrBetweenCriteria; any text other than "(and)", for example "(or)", leads to "(and)" with
    ''' the flag False.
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
