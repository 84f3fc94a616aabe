#Region "Uses"
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

#End Region

''' <summary>
''' Contains code to Update Rim Elevations on Storm and Sanitary Structures.
''' </summary>
''' <remarks>Updated for Networklayout changes from ACAD 2015 to 2017.
''' </remarks>
Public Class frmRimElevationUpdate
    Private ReturnMethod As String

    Private Sub frmRimElevationUpdate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ReturnMethod = "CANCEL"

        ' lets load the list of alignments into the combobox
        Dim oAeccDoc As Autodesk.AECC.Interop.UiLand.AeccDocument
        oAeccDoc = ceApp.AeccCOMApp.ActiveDocument

        Dim oSite As Autodesk.AECC.Interop.Land.AeccSite
        Dim oAlignment As Autodesk.AECC.Interop.Land.AeccAlignment

        ' first list alignments within sites
        For Each oSite In oAeccDoc.Sites
            ' Names are listed from sites first, then siteless alignments, matching the lookup
            ' order in GetAlignmentObjectFromName.
            For Each oAlignment In oSite.Alignments
                Me.cboAlignment.Items.Add(oAlignment.Name)
            Next
        Next

        ' then list alignments outside sites
        For Each oAlignment In oAeccDoc.AlignmentsSiteless
            Me.cboAlignment.Items.Add(oAlignment.Name)
        Next

        Me.lblProxy.Visible = False

        ' Set the size, location, and anchor to match lblProxy.
        Me.SelectPipe.Size = Me.lblProxy.Size
        Me.SelectPipe.Location = Me.lblProxy.Location
        Me.SelectPipe.TabIndex = 1
        Me.SelectPipe.Anchor = Me.lblProxy.Anchor

        ' Add the custom component.
        Me.Controls.Add(Me.SelectPipe)

    End Sub

    ''' <summary>
    ''' The checks run in order and stop at the first failure. GetListOfPipes must run before Count
    ''' is read.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' Verify entries then process.

        ' check for numeric crossfall
        If IsNumeric(Me.txtCrossfall.Text) = False Then
            MsgBox("Crossfall must be numeric")
            Exit Sub
        End If

        ' check that an alignment is selected
        If Me.cboAlignment.Text = "" Then
            MsgBox("You must select an Alignment to use for rim elevations")
            Exit Sub
        End If
        ' check that a profile is selected
        If Me.cboProfile.Text = "" Then
            MsgBox("You must select a Profile for the alignment to use for the rim elevations")
            Exit Sub
        End If

        ' check that pipes are selected
        Me.SelectPipe.GetListOfPipes()
        If Me.SelectPipe.Count < 1 Then
            MsgBox("No pipes Selected")
            Exit Sub
        End If

        ' cleared to run

        AdjustRimElevations()

    End Sub
    ''' <summary>
    ''' Sets the rim of each start and end structure of the selected pipes from the chosen profile
    ''' and crossfall while keeping its sump elevation. Each structure is logged as updated or
    ''' skipped.
    ''' </summary>
    Private Sub AdjustRimElevations()


        Dim i, k As Integer
        Dim RimElevationBeforeUpdate, rimElevationAfterUpdate, rimelevationUpdateAmount As Double
        Dim CornerSumpBeforeUpdate, CornerCrossFallAmount, CornerSumpAfterUpdate As Double
        Dim CornerSameAsCurrent As Boolean
        Dim ThisStationOffset, ThisStationStation, ThisStationCrossFall As Double
        Dim newRimElevation As Double
        Dim oAeccAlignment As Autodesk.AECC.Interop.Land.AeccAlignment
        Dim oAeccProfile As Autodesk.AECC.Interop.Land.AeccProfile

        i = 0

        ' get alignment object

        oAeccAlignment = Me.GetAlignmentObjectFromName(Me.cboAlignment.Text)
        ' Returns Nothing when no profile on the alignment carries this name.
        oAeccProfile = Me.GetProfileObjectFromName(Me.cboProfile.Text, oAeccAlignment)

        ' get an array of pipes
        Dim ArrayOfPipes() As Autodesk.AECC.Interop.Pipe.AeccPipe = Me.SelectPipe.ArrayOfPipes

        ' loop for each pipe in the array
        k = UBound(ArrayOfPipes)


        ' From here the proxy text box becomes the progress log and the pipe selector is hidden.
        ' Both buttons stay disabled until the loop ends.
        Me.lblProxy.Text = "Processing Pipes..."
        Me.lblProxy.Visible = True
        Me.SelectPipe.Visible = False
        cmdOk.Enabled = False
        cmdCancel.Enabled = False
        Dim oStructureIn As Autodesk.AECC.Interop.Pipe.AeccStructure
        Dim oStructureOut As Autodesk.AECC.Interop.Pipe.AeccStructure
        Dim iSize As Integer = 0
        Dim UpdatedStructures() As String
        ' With iSize 0 this makes a one-slot array holding Nothing. The first ReDim Preserve below
        ' reuses that slot, so the array only ever holds names of structures already visited.
        ReDim UpdatedStructures(iSize)

        ' Walks every pipe index from 0 to UBound. The check in cmdOk_Click ensures at least one
        ' pipe was selected before this runs.
        While i <= k

            oStructureIn = ArrayOfPipes(i).StartStructure
            If Not oStructureIn Is Nothing Then
                ' test that structure hasn't already been updated this run
                If Not Array.IndexOf(UpdatedStructures, oStructureIn.Name) >= 0 Then

                    CornerSameAsCurrent = True
                    ' test for stations
                    oAeccAlignment.StationOffset(oStructureIn.Position.X, oStructureIn.Position.Y, ThisStationStation, ThisStationOffset)

                    ' if the let doesn't return an answer then try just the start of the alignment and see if any adjacent
                    If ThisStationStation = 0.0 And ThisStationOffset = 0.0 Then
                        Dim TestX As Double
                        Dim TestY As Double

                        ' if the conversion didnt return any answer, check to see if its adjacent to the first point.
                        oAeccAlignment.PointLocation(oAeccAlignment.StartingStation, 0.0, TestX, TestY)
                        ' Both coordinates are rounded to whole drawing units before comparing.
                        ' For example, 1000.4 and 999.6 both round to 1000 and count as adjacent,
                        ' while 1000.4 and 1000.6 round to 1000 and 1001 and do not.
                        If Not Math.Round(TestX, 0) = Math.Round(oStructureIn.Position.X, 0) Or Not Math.Round(TestY, 0) = Math.Round(oStructureIn.Position.Y, 0) Then
                            Me.lblProxy.Text += vbNewLine & "Structure: " & oStructureIn.Name & " is not adjacent and could not be updated."
                            CornerSameAsCurrent = False
                        End If
                    End If

                    ' test for starting station
                    If ThisStationStation < oAeccProfile.StartingStation And CornerSameAsCurrent Then
                        Me.lblProxy.Text += vbNewLine & "Structure: " & oStructureIn.Name & " could not be updated. The station lies before start of profile."
                        CornerSameAsCurrent = False
                    End If

                    ' Test for ending station
                    If ThisStationStation > oAeccProfile.EndingStation And CornerSameAsCurrent Then
                        Me.lblProxy.Text += vbNewLine & "Structure: " & oStructureIn.Name & " could not be updated. The station lies after end of profile."
                        CornerSameAsCurrent = False
                    End If

                    If CornerSameAsCurrent = True Then

                        ' 8Aug2012: elevation of Alignmnet
                        CornerCrossFallAmount = oAeccProfile.ElevationAt(ThisStationStation)

                        ' calculate the crossfall of thsi corner
                        ThisStationCrossFall = ThisStationOffset * (CDbl(Me.txtCrossfall.Text) / 100)

                        ' calculate the rim elevation
                        newRimElevation = CornerCrossFallAmount - ThisStationCrossFall

                        ' get the existing RimElevation 
                        RimElevationBeforeUpdate = oStructureIn.RimElevation

                        ' calculate how much to move it
                        rimelevationUpdateAmount = newRimElevation - RimElevationBeforeUpdate

                        ' get the current Sump Elevation
                        CornerSumpBeforeUpdate = oStructureIn.SumpElevation

                        ' update the rimElevation
                        DebugProc.ddebug(1, String.Format("Before_Update_Rim:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", oStructureIn.Name, oStructureIn.RimElevation, newRimElevation, rimelevationUpdateAmount, oStructureIn.SumpElevation))
                        oStructureIn.RimElevation = newRimElevation
                        DebugProc.ddebug(1, String.Format("After_Update_Rim:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", oStructureIn.Name, oStructureIn.RimElevation, newRimElevation, rimelevationUpdateAmount, oStructureIn.SumpElevation))

                        ' re-set the sump elevation
                        ceStructure.Update_SumpElev(oStructureIn, CornerSumpBeforeUpdate)
                        DebugProc.ddebug(1, String.Format("After_Update_Sump:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", oStructureIn.Name, oStructureIn.RimElevation, newRimElevation, rimelevationUpdateAmount, oStructureIn.SumpElevation))

                        ' get the updated elevation
                        If Not oStructureIn.RimElevation = newRimElevation Or Not oStructureIn.SumpElevation = CornerSumpBeforeUpdate Then
                            Me.lblProxy.Text += vbNewLine & "Structure: " & oStructureIn.Name & " could not be updated."
                            ' make sure we dont update it again later
                        Else
                            Me.lblProxy.Text += vbNewLine & "Structure: " & oStructureIn.Name & " updated from " & Math.Round(RimElevationBeforeUpdate, 2).ToString & " to " & Math.Round(newRimElevation, 2).ToString
                        End If
                    End If

                    ' The name is recorded whether the structure was updated or skipped. A
                    ' structure shared by several pipes is therefore handled once per run. Two
                    ' structures with the same name are treated as one.
                    ReDim Preserve UpdatedStructures(iSize)
                    UpdatedStructures(iSize) = oStructureIn.Name
                    iSize += 1

                End If
            End If


            ' The end structure is handled after the start structure of the same pipe. A pipe
            ' whose start and end structure share a name processes only the start.
            oStructureOut = ArrayOfPipes(i).EndStructure
            If Not oStructureOut Is Nothing Then
                If Not Array.IndexOf(UpdatedStructures, oStructureOut.Name) >= 0 Then

                    CornerSameAsCurrent = True
                    ' test for stations
                    oAeccAlignment.StationOffset(oStructureOut.Position.X, oStructureOut.Position.Y, ThisStationStation, ThisStationOffset)

                    ' if the let doesn't return an answer then try just the start of the alignment and see if any adjacent
                    If ThisStationStation = 0.0 And ThisStationOffset = 0.0 Then
                        Dim OutTestX As Double
                        Dim OutTestY As Double

                        ' if the conversion didnt return any answer, check to see if its adjacent to the first point.
                        oAeccAlignment.PointLocation(oAeccAlignment.StartingStation, 0.0, OutTestX, OutTestY)
                        If Not Math.Round(OutTestX, 0) = Math.Round(oStructureOut.Position.X, 0) Or Not Math.Round(OutTestY, 0) = Math.Round(oStructureOut.Position.Y, 0) Then
                            Me.lblProxy.Text += vbNewLine & "Structure: " & oStructureOut.Name & " is not adjacent and could not be updated."
                            CornerSameAsCurrent = False
                        End If
                    End If


                    ' test for starting station
                    If ThisStationStation < oAeccProfile.StartingStation And CornerSameAsCurrent Then
                        Me.lblProxy.Text += vbNewLine & "Structure: " & oStructureOut.Name & " could not be updated. The station lies before start of profile."
                        CornerSameAsCurrent = False
                    End If

                    ' Test for ending station
                    If ThisStationStation > oAeccProfile.EndingStation And CornerSameAsCurrent Then
                        Me.lblProxy.Text += vbNewLine & "Structure: " & oStructureOut.Name & " could not be updated. The station lies after end of profile."
                        CornerSameAsCurrent = False
                    End If

                    If CornerSameAsCurrent = True Then

                        ' 8Aug2012: elevation of Alignmnet
                        CornerCrossFallAmount = oAeccProfile.ElevationAt(ThisStationStation)

                        ' calculate the crossfall of thsi corner
                        ThisStationCrossFall = ThisStationOffset * (CDbl(Me.txtCrossfall.Text) / 100)

                        ' calculate the rim elevation
                        newRimElevation = CornerCrossFallAmount - ThisStationCrossFall

                        ' get the existing RimElevation 
                        RimElevationBeforeUpdate = oStructureOut.RimElevation

                        ' calculate how much to move it
                        rimelevationUpdateAmount = newRimElevation - RimElevationBeforeUpdate

                        ' get the current Sump Elevation
                        CornerSumpBeforeUpdate = oStructureOut.SumpElevation

                        ' update the rimElevation
                        DebugProc.ddebug(1, String.Format("Before_Update_Rim:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", oStructureOut.Name, oStructureOut.RimElevation, newRimElevation, rimelevationUpdateAmount, oStructureOut.SumpElevation))
                        oStructureOut.RimElevation = newRimElevation
                        DebugProc.ddebug(1, String.Format("After_Update_Rim:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", oStructureOut.Name, oStructureOut.RimElevation, newRimElevation, rimelevationUpdateAmount, oStructureOut.SumpElevation))

                        ' re-set the sump elevation
                        ceStructure.Update_SumpElev(oStructureOut, CornerSumpBeforeUpdate)
                        DebugProc.ddebug(1, String.Format("After_Update_Sump:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", oStructureOut.Name, oStructureOut.RimElevation, newRimElevation, rimelevationUpdateAmount, oStructureOut.SumpElevation))

                        ' get the updated elevation
                        If Not oStructureOut.RimElevation = newRimElevation Or Not oStructureOut.SumpElevation = CornerSumpBeforeUpdate Then
                            Me.lblProxy.Text += vbNewLine & "Structure: " & oStructureOut.Name & " could not be updated."
                            ' make sure we dont update it again later
                        Else
                            Me.lblProxy.Text += vbNewLine & "Structure: " & oStructureOut.Name & " updated from " & Math.Round(RimElevationBeforeUpdate, 2).ToString & " to " & Math.Round(newRimElevation, 2).ToString
                        End If
                    End If

                    ReDim Preserve UpdatedStructures(iSize)
                    UpdatedStructures(iSize) = oStructureOut.Name
                    iSize += 1
                End If

            End If
            i += 1
        End While

        ' After a run, OK is hidden and Cancel becomes Close. Each time the form is shown it
        ' therefore performs at most one run.
        cmdCancel.Enabled = True
        cmdCancel.Text = "Close"
        cmdOk.Visible = False


        Me.lblProxy.Text += vbNewLine & "Processing Finished"
        Exit Sub


    End Sub

    ''' <summary>
    ''' Prompts for a selection limited to entities whose DXF type (group code 0) is AECC_PIPE.
    ''' Returns Nothing when the prompt status is not OK.
    ''' </summary>
    Private Function ssGetFilter() As Autodesk.AECC.Interop.Pipe.AeccPipe()

        ' Request for objects to be selected in the drawing area
        Dim myPipes() As Autodesk.AECC.Interop.Pipe.AeccPipe
        ' Start the selection process
        Dim i As Integer = 0


        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim AcadTypedValueArray() As Autodesk.AutoCAD.DatabaseServices.TypedValue = _
                   {New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, "AECC_PIPE")}

        Dim acSelFtr As New Autodesk.AutoCAD.EditorInput.SelectionFilter(AcadTypedValueArray)

        Dim acSSPrompt As PromptSelectionOptions = New PromptSelectionOptions()
        acSSPrompt.MessageForAdding = "Select Pipes:"
        ' With duplicates allowed, the same pipe can appear more than once in the returned array.
        acSSPrompt.AllowDuplicates = True

        ' Process the selection
        Dim acSSPrompRes As PromptSelectionResult = ed.GetSelection(acSSPrompt, acSelFtr)
        If acSSPrompRes.Status = PromptStatus.OK Then

            Dim acSSet As SelectionSet = acSSPrompRes.Value
            Dim acObjIdArray() As ObjectId = acSSet.GetObjectIds()

            Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Dim acTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb.TransactionManager

            Using acTrans.StartTransaction


                For Each acObjId As ObjectId In acObjIdArray

                    ' The third argument also opens erased objects. The transaction is only used
                    ' for reading and is never committed.
                    Dim acEnt As Entity = CType(acTrans.GetObject _
                        (acObjId, OpenMode.ForRead, True), Entity)

                    Dim thisPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
                    ' AcadObject gives the COM pipe that the rest of the form works with.
                    thisPipe = acEnt.AcadObject

                    ReDim Preserve myPipes(i)
                    myPipes(i) = thisPipe

                    i += 1

                Next
            End Using
            Return (myPipes)
        Else
            Return Nothing
        End If


    End Function
    ''' <summary>
    ''' Searches in the same order the Load handler lists names: site alignments first, then
    ''' siteless ones. If names repeat, the first match wins. Returns Nothing when there is no
    ''' match.
    ''' </summary>
    Private Function GetAlignmentObjectFromName(Alignname As String) As Autodesk.AECC.Interop.Land.AeccAlignment

        ' This Function Receives an Alignment Name and returns the Alignment object that's name matches
        Dim oAeccDoc As Autodesk.AECC.Interop.UiLand.AeccDocument
        oAeccDoc = ceApp.AeccCOMApp.ActiveDocument

        Dim oSite As Autodesk.AECC.Interop.Land.AeccSite
        Dim oAlignment As Autodesk.AECC.Interop.Land.AeccAlignment

        ' first list alignments within sites
        For Each oSite In oAeccDoc.Sites
            For Each oAlignment In oSite.Alignments
                If oAlignment.Name = Alignname Then
                    Return oAlignment
                End If
            Next
        Next
        ' then list alignments outside sites
        For Each oAlignment In oAeccDoc.AlignmentsSiteless
            If oAlignment.Name = Alignname Then
                Return oAlignment
            End If
        Next
        Return Nothing

    End Function


    ''' <summary>
    ''' Compares names exactly and returns the first match. Profiles of any type are searched, not
    ''' only finished ground.
    ''' </summary>
    Private Function GetProfileObjectFromName(Profilename As String, AlignmentObject As Autodesk.AECC.Interop.Land.AeccAlignment) As Autodesk.AECC.Interop.Land.AeccProfile

        ' this function receives an alignmentObject, and a profile name. It returns the matching profile instanciated object.

        ' iterate the profiles in the alignment until we find the one with the matching profilename
        Dim oProfile As Autodesk.AECC.Interop.Land.AeccProfile

        For Each oProfile In AlignmentObject.Profiles
            If oProfile.Name = Profilename Then
                ' found it
                Return oProfile
            End If
        Next
        Return Nothing


    End Function

    Private Sub cboAlignment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAlignment.SelectedIndexChanged
        ' when the user selects an alignment, then lets automatically populate the profile comboxbox list
        ' with the profiles in that alignment.

        Dim sAlignment As Autodesk.AECC.Interop.Land.AeccAlignment = Me.GetAlignmentObjectFromName(Me.cboAlignment.Text)


        ' first lets clear any existing profiles in the combobox
        Me.cboProfile.Items.Clear()

        Dim oAeccProfile As Autodesk.AECC.Interop.Land.AeccProfile

        ' Only finished-ground profiles are offered. If the alignment has none, the profile box
        ' stays empty and OK refuses to run.
        For Each oAeccProfile In sAlignment.Profiles
            If oAeccProfile.Type = Autodesk.AECC.Interop.Land.AeccProfileType.aeccFinishedGround Then
                Me.cboProfile.Items.Add(oAeccProfile.Name)
            End If
        Next
        If cboProfile.Items.Count > 0 Then
            ' Selecting the first entry fills cboProfile.Text, which is what the OK checks and the
            ' profile lookup read.
            cboProfile.SelectedIndex = 0
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' The form is hidden, not closed, so the instance and its control state stay alive.
        Me.Hide()
    End Sub

    ' Declare the custom component using events and defining properties.
    ' Add a TextBox control to the form that
    ' is the same size in the same location as the 
    ' custom control.
    ' Set its Visible property to false 
    ' Add code to set its size, location, and anchor
    ' in the form's load procedure.
    ' Add code to add the control to the form's 
    ' controls collection.
    Public WithEvents SelectPipe As ceSelectPipe = New ceSelectPipe
End Class
