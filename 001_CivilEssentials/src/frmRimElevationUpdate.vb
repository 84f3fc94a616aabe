''' <summary>
''' Sets the rim elevation of pipe-network structures from a chosen profile, dropping each rim by
''' the structure's offset from the alignment times a crossfall percentage. Load lists every
''' alignment by name and puts the pipe picker where the proxy label sits. Choosing an alignment
''' fills the profile list. OK checks the inputs, has the picker build its pipe list, then runs
''' AdjustRimElevations over each pipe's start and end structures. The proxy label is reused as the
''' results log, and the form is hidden rather than closed.
''' </summary>
Public Class frmRimElevationUpdate
    Dim ReturnMethod As String
    ''' <summary>
    ''' Created with the form and placed in Load; cmdOk_Click must call GetListOfPipes before
    ''' AdjustRimElevations reads ArrayOfPipes from it.
    ''' </summary>
    Public WithEvents SelectPipe As New ceSelectPipe 'new custom control to pick pipes by layer, name or all
    Private Sub frmRimElevationUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ReturnMethod = "CANCEL"

        ' Site alignments are added before siteless ones, the same order
        ' GetAlignmentObjectFromName searches, so if two alignments share a name the first one
        ' listed is the one used.
        Dim doc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        For Each objSite As Autodesk.AECC.Interop.Land.AeccSite In doc.Sites
            For Each objAlign As Autodesk.AECC.Interop.Land.AeccAlignment In objSite.Alignments
                cboAlignment.Items.Add(objAlign.Name)
            Next
        Next
        For Each objAlign As Autodesk.AECC.Interop.Land.AeccAlignment In doc.AlignmentsSiteless
            cboAlignment.Items.Add(objAlign.Name)
        Next

        ' The label only reserves space at design time; the picker takes its size, position and
        ' anchoring, and AdjustRimElevations later hides the picker and shows the label again as
        ' the output area.
        lblProxy.Visible = False
        'put the ceselectpipe control in the same spot as the proxy label
        SelectPipe.Size = lblProxy.Size
        SelectPipe.Location = lblProxy.Location
        SelectPipe.TabIndex = 1
        SelectPipe.Anchor = lblProxy.Anchor
        Me.Controls.Add(SelectPipe)
    End Sub
    ''' <summary>
    ''' The checks run in order and each failure shows a modal message and returns, leaving the form
    ''' open; the numeric check is what lets AdjustRimElevations call CDbl on the crossfall text
    ''' without a conversion error.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        If Not IsNumeric(txtCrossfall.Text) Then
            MsgBox("Crossfall must be numeric", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If
        If cboAlignment.Text = "" Then
            MsgBox("You must select an Alignment to use for rim elevations", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If
        If cboProfile.Text = "" Then
            MsgBox("You must select a Profile for the alignment to use for the rim elevations", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If
        ' The picker's list has to be rebuilt here so that both Count and ArrayOfPipes reflect the
        ' current picker settings.
        SelectPipe.GetListOfPipes()
        If SelectPipe.Count() < 1 Then
            MsgBox("No pipes Selected", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If
        AdjustRimElevations()
    End Sub
    ''' <summary>
    ''' For every selected pipe, first the start and then the end structure is located on the
    ''' alignment as a station and offset, checked against the profile's station range, and given a
    ''' new rim equal to the profile elevation minus offset times crossfall/100. With a profile
    ''' elevation of 100.00, an offset of 5 and a crossfall of 2, the drop is 5 × 0.02 = 0.10 and
    ''' the new rim is 99.90; an offset of -5 gives 100.10. Each outcome is appended to lblProxy.
    ''' </summary>
    Private Sub AdjustRimElevations()

        Dim I As Integer = 0
        'first get alignment and profile object, these must exist as they were selected from a combo box!
        Dim objAlignment As Autodesk.AECC.Interop.Land.AeccAlignment = GetAlignmentObjectFromName(cboAlignment.Text)
        'the next object will have been populated prior to being called. If it was not populated PipeArray will be empty
        Dim objProfile As Autodesk.AECC.Interop.Land.AeccProfile = GetProfileObjectFromName(cboProfile.Text, objAlignment)
        Dim ObjPipeArray As Autodesk.AECC.Interop.Pipe.AeccPipe() = SelectPipe.ArrayOfPipes

        ' UBound gives the last index, so the loop below visits every pipe the picker returned.
        Dim upperbounds As Integer = UBound(ObjPipeArray)
        ' Both buttons are disabled so the run cannot be restarted or the form hidden partway
        ' through.
        lblProxy.Text = "Processing Pipes..."
        lblProxy.Visible = True
        SelectPipe.Visible = False
        cmdOk.Enabled = False
        cmdCancel.Enabled = False

        Dim objStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
        Dim dblStationNum As Double
        Dim dblOffset As Double
        Dim dblAmountMoved As Double
        Dim dblOriginalRimElevation As Double
        Dim dblOriginalSumpElevation As Double
        Dim dblNewRimElevation As Double
        Dim dblElevAtLocation As Double
        Dim NamesDone As Integer = 0
        ' The array starts with one empty slot; the first ReDim Preserve at NamesDone = 0 keeps
        ' that length and overwrites it, and each later structure adds one slot. A structure
        ' shared by two pipes is therefore handled only once.
        Dim ArrayOfNamesDone(NamesDone) As String

        For I = 0 To upperbounds
            'these are structures for the start of the pipe'
            objStructure = ObjPipeArray(I).StartStructure
            If Not objStructure Is Nothing Then
                If Array.IndexOf(ArrayOfNamesDone, objStructure.Name) < 0 Then
                    Dim ContinueWithUpdate As Boolean = True
                    ' StationOffset fills dblStationNum and dblOffset by reference from the
                    ' structure's plan position.
                    objAlignment.StationOffset(objStructure.Position.X, objStructure.Position.Y, dblStationNum, dblOffset)
                    ' A zero station with a zero offset is not taken at face value. The structure is
                    ' accepted only if it sits on the alignment's start point; otherwise it is
                    ' reported as not adjacent and skipped.
                    If dblStationNum = 0 And dblOffset = 0 Then 'pipes are often connected to//with alignments
                        'changed to check if pointlocation at start station is 0,0 instead of Station and Offset = 0
                        Dim X As Double, Y As Double
                        objAlignment.PointLocation(objAlignment.StartingStation, 0.0, X, Y)
                        ' Coordinates are compared after rounding to whole units, so a start point
                        ' at X = 1000.4 and a structure at X = 999.6 both become 1000 and still
                        ' match.
                        If Not Math.Round(X, 0) = Math.Round(objStructure.Position.X, 0) Or Not Math.Round(Y, 0) = Math.Round(objStructure.Position.Y, 0) Then
                            lblProxy.Text = lblProxy.Text & vbCrLf & "Structure: " & objStructure.Name & " is not adjacent and could not be updated."
                            ContinueWithUpdate = False
                        End If
                    End If
                    ' Each range check runs only while ContinueWithUpdate is still true, so a
                    ' structure gets at most one failure message.
                    If dblStationNum < objProfile.StartingStation And ContinueWithUpdate Then
                        lblProxy.Text = lblProxy.Text & vbCrLf & "Structure: " & objStructure.Name & " could not be updated. The station lies before start of profile."
                        ContinueWithUpdate = False
                    End If
                    If dblStationNum > objProfile.EndingStation And ContinueWithUpdate Then
                        lblProxy.Text = lblProxy.Text & vbCrLf & "Structure: " & objStructure.Name & " could not be updated. The station lies after end of profile."
                        ContinueWithUpdate = False
                    End If
                    If ContinueWithUpdate Then
                        dblElevAtLocation = objProfile.ElevationAt(dblStationNum)
                        ' dblOffset is reused here to hold the vertical drop from crossfall rather
                        ' than the horizontal offset.
                        dblOffset = dblOffset * (CDbl(txtCrossfall.Text) / 100)
                        dblNewRimElevation = dblElevAtLocation - dblOffset
                        dblOriginalRimElevation = objStructure.RimElevation
                        ' The amount moved goes only into the debug log; it does not affect the
                        ' update.
                        dblAmountMoved = dblNewRimElevation - dblOriginalRimElevation 'positive number, down
                        ' The sump is read before the rim is changed, so the value restored by
                        ' Update_SumpElev and compared below is the pre-update sump.
                        dblOriginalSumpElevation = objStructure.SumpElevation
                        ' The three level-1 debug lines record the rim and sump before the change,
                        ' after the rim is set and after the sump is restored.
                        ddebug(1, String.Format("Before_Update_Rim:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", objStructure.Name, objStructure.RimElevation, dblNewRimElevation, dblAmountMoved, objStructure.SumpElevation))
                        objStructure.RimElevation = dblNewRimElevation
                        ddebug(1, String.Format("After_Update_Rim:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", objStructure.Name, objStructure.RimElevation, dblNewRimElevation, dblAmountMoved, objStructure.SumpElevation))
                        ceStructure.Update_SumpElev(objStructure, dblOriginalSumpElevation) 'This sets the sump to original Depth 
                        ddebug(1, String.Format("After_Update_Sump:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", objStructure.Name, objStructure.RimElevation, dblNewRimElevation, dblAmountMoved, objStructure.SumpElevation))
                        ' The values are read back and compared with exact Double equality. Any
                        ' difference is only reported in the log, and no earlier value is written
                        ' back.
                        If Not objStructure.RimElevation = dblNewRimElevation Or _
                        Not objStructure.SumpElevation = dblOriginalSumpElevation Then
                            lblProxy.Text = lblProxy.Text & vbCrLf & "Structure: " & objStructure.Name & " could not be updated."
                        Else
                            lblProxy.Text = lblProxy.Text & vbCrLf & "Structure: " & objStructure.Name & " updated from " & Math.Round(dblOriginalRimElevation, 2).ToString & " to " & Math.Round(dblNewRimElevation, 2).ToString
                        End If
                    End If
                    ' The name is recorded whether the structure was updated or skipped, so a
                    ' structure already reported is not attempted again through another pipe.
                    ReDim Preserve ArrayOfNamesDone(NamesDone)
                    ArrayOfNamesDone(NamesDone) = objStructure.Name
                    NamesDone = NamesDone + 1
                End If
            End If
            'repeat the above for the end structure'
            objStructure = ObjPipeArray(I).EndStructure
            If Not objStructure Is Nothing Then
                If Array.IndexOf(ArrayOfNamesDone, objStructure.Name) < 0 Then
                    Dim ContinueWithUpdate As Boolean = True
                    objAlignment.StationOffset(objStructure.Position.X, objStructure.Position.Y, dblStationNum, dblOffset)
                    ' The same start-of-alignment test as for start structures: a zero station
                    ' with zero offset counts only if the structure sits on the alignment's start
                    ' point.
                    If dblStationNum = 0 And dblOffset = 0 Then 'pipes are often connected to//with alignments
                        Dim X As Double, Y As Double
                        objAlignment.PointLocation(objAlignment.StartingStation, 0.0, X, Y)
                        If Not Math.Round(X, 0) = Math.Round(objStructure.Position.X, 0) Or Not Math.Round(Y, 0) = Math.Round(objStructure.Position.Y, 0) Then
                            lblProxy.Text = lblProxy.Text & vbCrLf & "Structure: " & objStructure.Name & " is not adjacent and could not be updated."
                            ContinueWithUpdate = False
                        End If
                    End If
                    If dblStationNum < objProfile.StartingStation And ContinueWithUpdate Then
                        lblProxy.Text = lblProxy.Text & vbCrLf & "Structure: " & objStructure.Name & " could not be updated. The station lies before start of profile."
                        ContinueWithUpdate = False
                    End If
                    If dblStationNum > objProfile.EndingStation And ContinueWithUpdate Then
                        lblProxy.Text = lblProxy.Text & vbCrLf & "Structure: " & objStructure.Name & " could not be updated. The station lies after end of profile."
                        ContinueWithUpdate = False
                    End If
                    If ContinueWithUpdate Then
                        dblElevAtLocation = objProfile.ElevationAt(dblStationNum)
                        dblOffset = dblOffset * (CDbl(txtCrossfall.Text) / 100)
                        dblNewRimElevation = dblElevAtLocation - dblOffset
                        dblOriginalRimElevation = objStructure.RimElevation
                        dblAmountMoved = dblNewRimElevation - dblOriginalRimElevation 'positive number, down
                        dblOriginalSumpElevation = objStructure.SumpElevation
                        ddebug(1, String.Format("Before_Update_Rim:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", objStructure.Name, objStructure.RimElevation, dblNewRimElevation, dblAmountMoved, objStructure.SumpElevation))
                        objStructure.RimElevation = dblNewRimElevation
                        ddebug(1, String.Format("After_Update_Rim:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", objStructure.Name, objStructure.RimElevation, dblNewRimElevation, dblAmountMoved, objStructure.SumpElevation))
                        ceStructure.Update_SumpElev(objStructure, dblOriginalSumpElevation) 'This sets the sump to original Depth 
                        ddebug(1, String.Format("After_Update_Sump:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", objStructure.Name, objStructure.RimElevation, dblNewRimElevation, dblAmountMoved, objStructure.SumpElevation))
                        If Not objStructure.RimElevation = dblNewRimElevation Or _
                        Not objStructure.SumpElevation = dblOriginalSumpElevation Then
                            lblProxy.Text = lblProxy.Text & vbCrLf & "Structure: " & objStructure.Name & " could not be updated."
                        Else
                            lblProxy.Text = lblProxy.Text & vbCrLf & "Structure: " & objStructure.Name & " updated from " & Math.Round(dblOriginalRimElevation, 2).ToString & " to " & Math.Round(dblNewRimElevation, 2).ToString
                        End If
                    End If
                    ReDim Preserve ArrayOfNamesDone(NamesDone)
                    ArrayOfNamesDone(NamesDone) = objStructure.Name
                    NamesDone = NamesDone + 1
                End If
            End If
        Next
        ' After the loop, Cancel becomes a Close button and OK is hidden, so this form instance
        ' cannot start a second run.
        cmdCancel.Enabled = True
        cmdCancel.Text = "Close"
        cmdOk.Visible = False
        lblProxy.Text = lblProxy.Text & vbCrLf & "Processing Finished"

    End Sub
    ''' <summary>
    ''' Prompts for a selection limited to pipe entities and returns their COM pipe objects, or
    ''' Nothing if the prompt does not end with OK status.
    ''' </summary>
    Private Function ssGetFilter() As Autodesk.AECC.Interop.Pipe.AeccPipe()
        'allows user to select multiple objects of same type for editing
        Dim returnedPipes() As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim X As Integer = 0
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = _
         Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim adoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim tvs(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
        ' DXF group code 0 filters on entity type name, so only AECC_PIPE entities can be
        ' selected.
        tvs(0) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, "AECC_PIPE")

        Dim sf As New Autodesk.AutoCAD.EditorInput.SelectionFilter(tvs)
        Dim pso As New Autodesk.AutoCAD.EditorInput.PromptSelectionOptions
        pso.MessageForAdding = "Select Pipes:"
        ' With duplicates allowed, a pipe picked twice can appear twice in the returned array.
        pso.AllowDuplicates = True
        Dim pSelRes As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = _
             ed.GetSelection(pso, sf)

        If pSelRes.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Return Nothing
        Dim idsSS As Autodesk.AutoCAD.DatabaseServices.ObjectId() = _
            pSelRes.Value.GetObjectIds()
        Dim trx As Autodesk.AutoCAD.DatabaseServices.TransactionManager = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = trx.StartTransaction
            Dim Id As Autodesk.AutoCAD.DatabaseServices.ObjectId
            For Each Id In idsSS
                Dim objPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
                ' The managed entity is opened read-only, with erased objects allowed, only to
                ' reach its COM wrapper through AcadObject.
                objPipe = CType(trx.GetObject(Id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, True), Autodesk.AutoCAD.DatabaseServices.Entity).AcadObject
                ' The array grows by one slot per selected id, keeping earlier entries.
                ReDim Preserve returnedPipes(X)
                returnedPipes(X) = objPipe
                X = X + 1
            Next

        End Using
        ssGetFilter = returnedPipes

    End Function
    ''' <summary>
    ''' Searches site alignments first and then siteless ones, returning the first exact name match,
    ''' or Nothing when no alignment has that name.
    ''' </summary>
    Private Function GetAlignmentObjectFromName(ByVal Alignname As String) As Autodesk.AECC.Interop.Land.AeccAlignment
        Dim doc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        For Each objSite As Autodesk.AECC.Interop.Land.AeccSite In doc.Sites
            For Each objAlign As Autodesk.AECC.Interop.Land.AeccAlignment In objSite.Alignments
                If objAlign.Name = Alignname Then
                    Return objAlign
                End If
            Next
        Next
        For Each objAlign As Autodesk.AECC.Interop.Land.AeccAlignment In doc.AlignmentsSiteless
            If objAlign.Name = Alignname Then
                Return objAlign
            End If
        Next
        Return Nothing

    End Function
    ''' <summary>
    ''' Looks at every profile of the alignment, not only the corridor-surface profiles offered in
    ''' the combo, and returns Nothing if no name matches.
    ''' </summary>
    Private Function GetProfileObjectFromName(ByVal Profilename As String, ByVal AlignmentObject As Autodesk.AECC.Interop.Land.AeccAlignment) As Autodesk.AECC.Interop.Land.AeccProfile
        For Each objProfile As Autodesk.AECC.Interop.Land.AeccProfile In AlignmentObject.Profiles
            If objProfile.Name = Profilename Then Return objProfile
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' The alignment name comes from the list built in Load, so the lookup finds an object.
    ''' </summary>
    Private Sub cboAlignment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAlignment.SelectedIndexChanged
        Dim objAlignment As Autodesk.AECC.Interop.Land.AeccAlignment = GetAlignmentObjectFromName(cboAlignment.Text)
        cboProfile.Items.Clear()
        For Each objProfile As Autodesk.AECC.Interop.Land.AeccProfile In objAlignment.Profiles
            ' Only corridor-surface profiles are offered for rim elevations.
            If objProfile.Type = Autodesk.AECC.Interop.Land.AeccProfileType.aeccProfileCorridorSurface Then
                cboProfile.Items.Add(objProfile.Name)
            End If
        Next
        ' The first profile is preselected when there is one, so OK can proceed without a second
        ' choice.
        If cboProfile.Items.Count > 0 Then
            cboProfile.SelectedIndex = 0
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Hiding keeps the instance and its controls; Load, which fills the alignment list and
        ' places the picker, does not run again when the same instance is shown later.
        Me.Hide()
    End Sub
End Class
