' Collects selection criteria for drawing objects in a Windows Forms dialog and hands them to
' SelectionSetHelper, which does the picking and selecting. Twelve check boxes each switch one
' criterion flag on SelectionSetHelper and enable its search text box, and Pick Objects stays
' enabled while any of them is checked. Edited search boxes are recorded in TextBoxesChanged. Each
' action button first passes the form to UpdateTextBoxesFromChanges, then runs one helper routine,
' and the picking buttons then refresh the boxes through UpdateTextBoxes. Analyze shows the
' selection result in LabelResults, while OK runs the selection and closes with DialogResult OK. A
' separate path turns a chosen Civil 3D point group into a SelectionSet of its COGO points, which
' callers read through GetSelection.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' The form keeps little state of its own: the point-group selection, an ObjectId array, the help
''' file path and the list of edited search boxes. The criteria flags and the or/and switch are set
''' on SelectionSetHelper through its type name, not on this instance.
''' </summary>
Public Class frmSelectionSet
    ''' <summary>
    ''' Built by PointGrps_SelectionChanged from the points of one point group. It stays Nothing
    ''' until a group with at least one point is chosen, and GetSelection returns it as is.
    ''' </summary>
    Dim ssGrp As SelectionSet
    ''' <summary>
    ''' Upper bound 4 gives five ObjectId slots, indices 0 to 4. GetPtID returns this array itself,
    ''' since arrays are reference types, so a caller that writes into it changes this field too.
    ''' </summary>
    Dim PtID(4) As ObjectId
    Public Property HelpFile As String
    ''' <summary>
    ''' The help file path is kept for cmdHelp_Click, and TextBoxesChanged is created here so the
    ''' TextChanged handlers have a list to add to.
    ''' </summary>
    Public Sub New(hlpFile As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.HelpFile = hlpFile

        Me.TextBoxesChanged = New List(Of TextBox)
    End Sub
    ''' <summary>
    ''' Opens every alignment of the active Civil document for read inside one transaction. The
    ''' transaction ends at End Using without a commit, and nothing here is opened for write.
    ''' </summary>
    Private Sub AlignmentList_DropDownOpened(sender As Object, e As EventArgs)
        Dim doc As CivilDocument = CivilApplication.ActiveDocument
        Dim acAppDocMgr As DocumentManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim acDoc As Document = acAppDocMgr.MdiActiveDocument
        Dim lists As List(Of String)
        Using acTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            Dim IDList As ObjectIdCollection = doc.GetAlignmentIds
            lists = New List(Of String)

            For Each id In IDList
                Dim Obj As Alignment = acTrans.GetObject(id, OpenMode.ForRead)

            Next

        End Using
    End Sub
    Private Sub CogoPts_DropDownOpened(sender As Object, e As EventArgs)
        Dim doc As CivilDocument = CivilApplication.ActiveDocument
        Dim acAppDocMgr As DocumentManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim acDoc As Document = acAppDocMgr.MdiActiveDocument
        Dim list As List(Of String)
        Using acTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            Dim PtColl As CogoPointCollection = doc.CogoPoints
            list = New List(Of String)

            ' Enumerating the CogoPointCollection yields ObjectIds, and GetObject opens each one
            ' through the top transaction started above.
            For Each id In PtColl
                Dim Obj As Object = id.GetObject(OpenMode.ForRead)

            Next
        End Using
    End Sub
    Private Sub PointGrps_DropDownOpened(sender As Object, e As EventArgs)
        Dim doc As CivilDocument = CivilApplication.ActiveDocument
        Dim acAppDocMgr As DocumentManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim acDoc As Document = acAppDocMgr.MdiActiveDocument
        Dim list As List(Of String)
        Using acTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            Dim GrpColl As PointGroupCollection = doc.PointGroups

            ' Iterating the PointGroupCollection likewise yields ObjectIds, each opened for read
            ' through the current transaction.
            For Each id In GrpColl
                Dim Obj As Object = id.GetObject(OpenMode.ForRead)


            Next
        End Using
    End Sub
    ''' <summary>
    ''' Takes the point group named by the sender's SelectedItem and turns its points into ssGrp.
    ''' The sender is late bound as Object, so any control exposing SelectedItem can call this, and
    ''' CStr turns the item into the name key for PointGroupCollection.Item.
    ''' </summary>
    Friend Sub PointGrps_SelectionChanged(sender As Object)
        Dim doc As CivilDocument = CivilApplication.ActiveDocument
        Dim acAppDocMgr As DocumentManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim acDoc As Document = acAppDocMgr.MdiActiveDocument
        Using acTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            Dim PtGrpColl As PointGroupCollection = doc.PointGroups

            Dim GrpObj As PointGroup = acTrans.GetObject(PtGrpColl.Item(CStr(sender.SelectedItem)), OpenMode.ForRead)

            Dim ptIDs As New ObjectIdCollection
            Dim qry As New StandardPointGroupQuery

            Dim cogoPts As CogoPointCollection = doc.CogoPoints
            ' GetPointNumbers gives point numbers, not ids, so each number is mapped back to its
            ' ObjectId through GetPointByPointNumber. For example, a group holding points 101, 102
            ' and 105 adds three ids, in the order the numbers come back.
            Dim pointNumbers As UInteger() = GrpObj.GetPointNumbers()
            For Each ptNum In pointNumbers
                ptIDs.Add(cogoPts.GetPointByPointNumber(ptNum))
                ' After each point is added, the whole collection is copied into a new array with
                ' upper bound Count - 1 and ssGrp is replaced. Once the loop ends, ssGrp covers
                ' every point of the group; with three points the arrays hold 1, 2 and then 3 ids.
                ' An empty group skips the loop and leaves ssGrp as it was.
                Dim selPtArr(ptIDs.Count - 1) As ObjectId
                ptIDs.CopyTo(selPtArr, 0)
                ssGrp = SelectionSet.FromObjectIds(selPtArr)
            Next
        End Using
    End Sub
    Function GetSelection() As SelectionSet
        Return ssGrp
    End Function
    Function GetPtID() As ObjectId()
        Return PtID
    End Function
    Private Sub button2_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Each of the twelve check box handlers follows one pattern. It copies the checked state into
    ''' the matching ShouldPick flag on SelectionSetHelper, enables or disables that criterion's
    ''' search text box, and then recomputes the Pick Objects button.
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
    ''' Or without short-circuit over all twelve criteria check boxes: Pick Objects is enabled when
    ''' at least one is checked and disabled when none are. A new criterion check box has to be
    ''' added to this expression, or it will not enable the button.
    ''' </summary>
    Private Sub ShouldPickerBeChecked()

        ButtonPickObjects.Enabled = CheckBoxPickBlock.Checked Or CheckBoxPickColor.Checked Or CheckBoxPickDescription.Checked Or CheckBoxPickDimensionStyle.Checked Or CheckBoxPickElevation.Checked Or CheckBoxPickLayer.Checked Or CheckBoxPickLinetype.Checked Or CheckBoxPickName.Checked Or CheckBoxPickNumber.Checked Or CheckBoxPickObject.Checked Or CheckBoxPickRawDescription.Checked Or CheckBoxPickTextStyle.Checked
    End Sub
    ''' <summary>
    ''' Every action button keeps this order. UpdateTextBoxesFromChanges receives the form first,
    ''' then one SelectionSetHelper routine runs, then UpdateTextBoxes receives the form again. Keep
    ''' the same sequence when adding a button.
    ''' </summary>
    Private Sub ButtonPickObjects_Click(sender As Object, e As EventArgs) Handles ButtonPickObjects.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)

        Call SelectionSetHelper.GetObjectProperties()

        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub
    ''' <summary>
    ''' Shows the help file given to the constructor, passing cmdHelp along with the path.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        HelpHelper.ShowHelp(cmdHelp, HelpFile)
    End Sub

    Private Sub ButtonListObject_Click(sender As Object, e As EventArgs) Handles ButtonListObject.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)

        Call SelectionSetHelper.GetObjectsFromUser()

        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub
    Private Sub ButtonListColors_Click(sender As Object, e As EventArgs) Handles ButtonListColors.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)

        Call SelectionSetHelper.GetColorFromUser()

        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub

    Private Sub ButtonListLinetypes_Click(sender As Object, e As EventArgs) Handles ButtonListLinetypes.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)

        Call SelectionSetHelper.GetLinetypeFromUser()

        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub

    Private Sub ButtonListLayers_Click(sender As Object, e As EventArgs) Handles ButtonListLayers.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)

        Call SelectionSetHelper.GetLayersFromUser()

        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub

    Private Sub ButtonListBlocks_Click(sender As Object, e As EventArgs) Handles ButtonListBlocks.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)

        Call SelectionSetHelper.GetBlocksFromUser()

        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub

    Private Sub ButtonListTextStyles_Click(sender As Object, e As EventArgs) Handles ButtonListTextStyles.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)

        Call SelectionSetHelper.GetTextStylesFromUser()

        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub

    Private Sub ButtonListDimensionStyles_Click(sender As Object, e As EventArgs) Handles ButtonListDimensionStyles.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)

        Call SelectionSetHelper.GetDimStylesFromUser()

        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub

    Private Sub ButtonListNames_Click(sender As Object, e As EventArgs) Handles ButtonListNames.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)

        Call SelectionSetHelper.GetNamesFromUser()

        SelectionSetHelper.UpdateTextBoxes(Me)
    End Sub

    ''' <summary>
    ''' Runs the criteria selection and shows the string it returns in LabelResults without closing
    ''' the dialog. Activate then brings the form to the front and gives it focus, so the user can
    ''' adjust criteria and analyze again.
    ''' </summary>
    Private Sub ButtonAnalyze_Click(sender As Object, e As EventArgs) Handles ButtonAnalyze.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)

        Me.LabelResults.Text = SelectionSetHelper.SelectObjectsFromCriteria()
        Me.Activate()

    End Sub
    ''' <summary>
    ''' Holds the search text boxes edited since the form was built. Each TextChanged handler below
    ''' adds its own box, and the Contains check keeps a box in the list at most once, however many
    ''' keystrokes occur.
    ''' </summary>
    Property TextBoxesChanged As List(Of TextBox)

    Private Sub TextBoxSearchObjects_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchObjects.TextChanged
        If Me.TextBoxesChanged.Contains(Me.TextBoxSearchObjects) = False Then Me.TextBoxesChanged.Add(Me.TextBoxSearchObjects)
    End Sub

    Private Sub TextBoxSearchLayers_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchLayers.TextChanged
        If Me.TextBoxesChanged.Contains(Me.TextBoxSearchLayers) = False Then Me.TextBoxesChanged.Add(Me.TextBoxSearchLayers)
    End Sub
    Private Sub TextBoxSearchBlocks_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchBlocks.TextChanged
        If Me.TextBoxesChanged.Contains(Me.TextBoxSearchBlocks) = False Then Me.TextBoxesChanged.Add(Me.TextBoxSearchBlocks)
    End Sub
    Private Sub TextBoxSearchTextStyles_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchTextStyles.TextChanged
        If Me.TextBoxesChanged.Contains(Me.TextBoxSearchTextStyles) = False Then Me.TextBoxesChanged.Add(Me.TextBoxSearchTextStyles)
    End Sub
    Private Sub TextBoxSearchDimensionStyles_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchDimensionStyles.TextChanged
        If Me.TextBoxesChanged.Contains(Me.TextBoxSearchDimensionStyles) = False Then Me.TextBoxesChanged.Add(Me.TextBoxSearchDimensionStyles)
    End Sub
    Private Sub TextBoxSearchColors_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchColors.TextChanged
        If Me.TextBoxesChanged.Contains(Me.TextBoxSearchColors) = False Then Me.TextBoxesChanged.Add(Me.TextBoxSearchColors)
    End Sub
    Private Sub TextBoxSearchLinetypes_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchLinetypes.TextChanged
        If Me.TextBoxesChanged.Contains(Me.TextBoxSearchLinetypes) = False Then Me.TextBoxesChanged.Add(Me.TextBoxSearchLinetypes)
    End Sub
    Private Sub TextBoxSearchElevations_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchElevations.TextChanged
        If Me.TextBoxesChanged.Contains(Me.TextBoxSearchElevations) = False Then Me.TextBoxesChanged.Add(Me.TextBoxSearchElevations)
    End Sub
    Private Sub TextBoxSearchDescriptions_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchDescriptions.TextChanged
        If Me.TextBoxesChanged.Contains(Me.TextBoxSearchDescriptions) = False Then Me.TextBoxesChanged.Add(Me.TextBoxSearchDescriptions)
    End Sub
    Private Sub TextBoxSearchRawDescriptions_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchRawDescriptions.TextChanged
        If Me.TextBoxesChanged.Contains(Me.TextBoxSearchRawDescriptions) = False Then Me.TextBoxesChanged.Add(Me.TextBoxSearchRawDescriptions)
    End Sub
    Private Sub TextBoxSearchNames_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchNames.TextChanged
        If Me.TextBoxesChanged.Contains(Me.TextBoxSearchNames) = False Then Me.TextBoxesChanged.Add(Me.TextBoxSearchNames)
    End Sub
    Private Sub TextBoxSearchNumbers_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchNumbers.TextChanged
        If Me.TextBoxesChanged.Contains(Me.TextBoxSearchNumbers) = False Then Me.TextBoxesChanged.Add(Me.TextBoxSearchNumbers)
    End Sub


    ''' <summary>
    ''' Sets DialogResult to Cancel before closing, so a caller that showed the form with ShowDialog
    ''' receives Cancel.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Follows the same order as the other buttons. The text returned by SelectObjectsFromCriteria
    ''' is discarded, and the dialog closes with DialogResult OK.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        SelectionSetHelper.UpdateTextBoxesFromChanges(Me)

        SelectionSetHelper.SelectObjectsFromCriteria()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub
    ''' <summary>
    ''' Double Click not working for some reason - Click seem to catch everything.
    ''' </summary>
    Private Sub Label1_DoubleClick(sender As Object, e As EventArgs) Handles Label1.DoubleClick
        ' Toggles the joiner between criteria. Only the exact text (and) switches to (or) and sets
        ' UseOrBetweenCriteria to True. Any other label text, including (or), goes back to (and)
        ' with the flag False, so the label and the flag stay in step.
        If Me.Label1.Text = "(and)" Then
            Me.Label1.Text = "(or)"
            SelectionSetHelper.UseOrBetweenCriteria = True
        Else
            Me.Label1.Text = "(and)"
            SelectionSetHelper.UseOrBetweenCriteria = False
        End If
    End Sub
End Class
