' Sets the rim elevation of pipe network structures from a finished ground profile on a chosen
' alignment, lowered by a crossfall percentage times each structure's offset from the alignment.
' Load fills the alignment list from site and siteless alignments and puts the pipe selection
' control where the proxy label sits. Picking an alignment fills the profile list. OK checks the
' inputs, has the selection control gather its pipes, then visits each pipe's start and end
' structures once, writing one result line per structure into the proxy label, which then serves
' as the log. Option Compare Text makes every string = and <> below case-insensitive, name lookups
' included.
Option Compare Text

Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiLand



Public Class frmRimElevationUpdate
    ''' <summary>
    ''' Created with the form but only sized, placed and added to Controls in Load, so it is not
    ''' shown before Load runs.
    ''' </summary>
    Public WithEvents SelectPipe As ceSelectPipe = New ceSelectPipe
    ''' <summary>
    ''' Set to "CANCEL" on load; nothing else in this class changes it.
    ''' </summary>
    Private ReturnMethod As String
    Private Sub frmRimElevationUpdate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ReturnMethod = "CANCEL"
        Dim Doc As Autodesk.AECC.Interop.UiLand.AeccDocument

        'get list of alignments
        Doc = ceApp.AeccCOMApp.ActiveDocument
        Dim Site As AeccSite
        Dim Alignment As AeccAlignment

        ' Site alignments come before siteless ones, so if two alignments share a name, the name
        ' is listed twice and the lookup by name finds the site one.
        For Each Site In Doc.Sites
            For Each Alignment In Site.Alignments
                cboAlignment.Items.Add(Alignment.Name)
            Next
        Next

        For Each Alignment In Doc.AlignmentsSiteless
            cboAlignment.Items.Add(Alignment.Name)
        Next

        ' The label is a placeholder: the selection control takes its size, location and anchor,
        ' and the hidden label is shown again later as the progress log.
        lblProxy.Visible = False
        SelectPipe.Size = lblProxy.Size
        SelectPipe.Location = lblProxy.Location
        SelectPipe.TabIndex = 1
        SelectPipe.Anchor = lblProxy.Anchor

        Me.Controls.Add(SelectPipe)
    End Sub

    ''' <summary>
    ''' The checks run in order and stop at the first failure, so no pipes are gathered until
    ''' crossfall, alignment and profile are all set.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' Checking this here means the CDbl calls in AdjustRimElevations only see text that
        ' IsNumeric accepted.
        If Not IsNumeric(txtCrossfall.Text) Then
            MsgBox("Crossfall must be numeric")
            Exit Sub
        End If
        If cboAlignment.Text = "" Then
            MsgBox("You must select an Alignment to use for rim elevations")
            Exit Sub
        End If
        If cboProfile.Text = "" Then
            MsgBox("You must select a Profile for the alignment to use for the rim elevations")
            Exit Sub
        End If

        ' Must run before Count or ArrayOfPipes are read, since both reflect the list this call
        ' builds.
        SelectPipe.GetListOfPipes()
        If SelectPipe.Count < 1 Then
            MsgBox("No pipes Selected")
            Exit Sub
        End If

        AdjustRimElevations()
    End Sub

    ''' <summary>
    ''' Works through the selected pipes by index from 0 to the upper bound. For each end structure
    ''' not yet seen, it finds the station and offset, rejects stations outside the profile,
    ''' computes and writes the new rim, restores the sump and logs the outcome.
    ''' </summary>
    Private Sub AdjustRimElevations()
        Dim Alignment As AeccAlignment
        Dim Profile As AeccProfile

        Dim PipeCount As Integer = 0

        'Define profile
        Alignment = GetAlignmentObjectFromName(cboAlignment.Text)
        Profile = GetProfileObjectFromName(cboProfile.Text, Alignment)

        Dim EndPipe As Integer = 0

        Dim Pipe As AeccPipe
        Dim ArrayOfPipes = SelectPipe.ArrayOfPipes
        ' UBound gives the last index, so the loop condition <= EndPipe covers every element, e.g.
        ' three pipes give EndPipe 2 and indexes 0, 1, 2.
        EndPipe = UBound(ArrayOfPipes)

        ' The selection control is hidden and both buttons disabled while processing, so the run
        ' cannot be started twice or the form closed mid-update.
        lblProxy.Text = "Processing Pipes..."
        lblProxy.Visible = True
        SelectPipe.Visible = False
        cmdOk.Enabled = False
        cmdCancel.Enabled = False

        Dim [Structure] As AeccStructure
        Dim StationAlign As Double
        Dim Offset As Double
        Dim ProfileElev As Double
        Dim Adjustment As Double
        Dim NewElev As Double
        Dim StructOK As Boolean
        Dim OldElev As Double

        ' Names of structures already handled; a structure shared by two pipes is processed only
        ' once. The first name fills slot 0, since ReDim Preserve Dsque(0) keeps the size at one.
        Dim Dsque(0) As String
        Dim DsCount As Integer = 0
        ' Sump elevation read before the rim is changed, so it can be put back and then checked
        ' after the rim write.
        Dim SumpElev As Double

        Do While PipeCount <= EndPipe
            Pipe = ArrayOfPipes(PipeCount)
            ' A pipe with no structure at this end returns Nothing and the block is skipped.
            [Structure] = Pipe.StartStructure
            If [Structure] IsNot Nothing Then
                If Array.IndexOf(Dsque, [Structure].Name) < 0 Then
                    StructOK = True

                    Alignment.StationOffset([Structure].Position.X, [Structure].Position.Y,
                                             StationAlign, Offset)

                    ' A zero station with a zero offset is accepted only when the structure lies at
                    ' the alignment start point, compared to the nearest whole unit. PointLocation
                    ' writes the X and Y of that point into StartingStation and StartingOffset.
                    If StationAlign = 0 And Offset = 0 Then
                        Dim StartingStation As Double, StartingOffset As Double
                        Alignment.PointLocation(Alignment.StartingStation, 0, StartingStation, StartingOffset)
                        If Math.Round(StartingStation, 0) <> Math.Round([Structure].Position.X, 0) Or Math.Round(StartingOffset, 0) <> Math.Round([Structure].Position.Y, 0) Then
                            lblProxy.Text = lblProxy.Text & vbNewLine & "Structure: " & [Structure].Name & " is not adjacent and could not be updated."
                            StructOK = False
                        End If
                    End If
                    ' E.g. a profile starting at station 50 and a structure at station 42 gives
                    ' this message; StructOK keeps a structure to one failure message.
                    If StationAlign < Profile.StartingStation And StructOK Then
                        lblProxy.Text = lblProxy.Text & vbNewLine & "Structure: " & [Structure].Name & " could not be updated. The station lies before start of profile."
                        StructOK = False
                    End If

                    If StationAlign > Profile.EndingStation And StructOK Then
                        lblProxy.Text = lblProxy.Text & vbNewLine & "Structure: " & [Structure].Name & " could not be updated. The station lies after end of profile."
                        StructOK = False
                    End If

                    If StructOK Then
                        ProfileElev = Profile.ElevationAt(StationAlign)

                        ' Crossfall is a percentage: 2 with an offset of 5 gives 5 * 0.02 = 0.1,
                        ' so a profile elevation of 100.00 becomes a rim of 99.90. A negative
                        ' offset gives a negative adjustment and raises the rim instead.
                        Adjustment = Offset * ((CDbl(txtCrossfall.Text) / 100))
                        NewElev = ProfileElev - Adjustment

                        OldElev = [Structure].RimElevation

                        Dim AmountMoved As Double

                        AmountMoved = NewElev - OldElev
                        ' Captured before RimElevation is written so the value passed to
                        ' Update_SumpElev is the sump as it was before the rim moved.
                        SumpElev = [Structure].SumpElevation

                        ' These three debug lines log the structure's values before the rim write,
                        ' after it and after the sump restore.
                        DebugProc.ddebug(1, String.Format("Before_Update_Rim:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", [Structure].Name, [Structure].RimElevation, NewElev, AmountMoved, [Structure].SumpElevation))
                        [Structure].RimElevation = NewElev    ' correct value
                        DebugProc.ddebug(1, String.Format("After_Update_Rim:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", [Structure].Name, [Structure].RimElevation, NewElev, AmountMoved, [Structure].SumpElevation))

                        ceStructure.Update_SumpElev([Structure], SumpElev) ' Line to ensure consistent sump depth after Rim Elev update
                        DebugProc.ddebug(1, String.Format("After_Update_Sump:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", [Structure].Name, [Structure].RimElevation, NewElev, AmountMoved, [Structure].SumpElevation))

                        ' The read-back is compared exactly to the values written; any difference,
                        ' however small, is reported as a failure. Only the success message rounds
                        ' to two decimals.
                        If [Structure].RimElevation <> NewElev Or [Structure].SumpElevation <> SumpElev Then
                            lblProxy.Text = lblProxy.Text & vbNewLine & "Structure: " & [Structure].Name & " could not be updated."
                        Else
                            lblProxy.Text = lblProxy.Text & vbNewLine & "Structure: " & [Structure].Name & " updated from " & Math.Round(OldElev, 2).ToString & " to " & Math.Round(NewElev, 2).ToString
                        End If
                    End If
                    ' The name is recorded whether or not the update happened, so a rejected
                    ' structure is also reported only once.
                    ReDim Preserve Dsque(DsCount)
                    Dsque(DsCount) = [Structure].Name
                    DsCount = DsCount + 1
                End If
            End If


            ' Same steps as the start structure; a change to either block must be made to both to
            ' keep the results consistent.
            [Structure] = Pipe.EndStructure
            If [Structure] IsNot Nothing Then
                If Array.IndexOf(Dsque, [Structure].Name) < 0 Then
                    StructOK = True

                    Alignment.StationOffset([Structure].Position.X, [Structure].Position.Y,
                                             StationAlign, Offset)

                    If StationAlign = 0 And Offset = 0 Then
                        Dim StartingStation As Double, StartingOffset As Double
                        Alignment.PointLocation(Alignment.StartingStation, 0, StartingStation, StartingOffset)
                        If Math.Round(StartingStation, 0) <> Math.Round([Structure].Position.X, 0) Or Math.Round(StartingOffset, 0) <> Math.Round([Structure].Position.Y, 0) Then
                            lblProxy.Text = lblProxy.Text & vbNewLine & "Structure: " & [Structure].Name & " is not adjacent and could not be updated."
                            StructOK = False
                        End If
                    End If
                    If StationAlign < Profile.StartingStation And StructOK Then
                        lblProxy.Text = lblProxy.Text & vbNewLine & "Structure: " & [Structure].Name & " could not be updated. The station lies before start of profile."
                        StructOK = False
                    End If

                    If StationAlign > Profile.EndingStation And StructOK Then
                        lblProxy.Text = lblProxy.Text & vbNewLine & "Structure: " & [Structure].Name & " could not be updated. The station lies after end of profile."
                        StructOK = False
                    End If

                    If StructOK Then
                        ProfileElev = Profile.ElevationAt(StationAlign)

                        Adjustment = Offset * ((CDbl(txtCrossfall.Text) / 100))
                        NewElev = ProfileElev - Adjustment

                        OldElev = [Structure].RimElevation

                        Dim AmountMoved As Double

                        AmountMoved = NewElev - OldElev
                        SumpElev = [Structure].SumpElevation

                        DebugProc.ddebug(1, String.Format("Before_Update_Rim:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", [Structure].Name, [Structure].RimElevation, NewElev, AmountMoved, [Structure].SumpElevation))
                        [Structure].RimElevation = NewElev    ' correct value
                        DebugProc.ddebug(1, String.Format("After_Update_Rim:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", [Structure].Name, [Structure].RimElevation, NewElev, AmountMoved, [Structure].SumpElevation))

                        ceStructure.Update_SumpElev([Structure], SumpElev) ' Line to ensure consistent sump depth after Rim Elev update
                        DebugProc.ddebug(1, String.Format("After_Update_Sump:name={0}, RimElev={1}, NewElev={2}, AmountMoved={3}, SumpElev={4}", [Structure].Name, [Structure].RimElevation, NewElev, AmountMoved, [Structure].SumpElevation))

                        If [Structure].RimElevation <> NewElev Or [Structure].SumpElevation <> SumpElev Then
                            lblProxy.Text = lblProxy.Text & vbNewLine & "Structure: " & [Structure].Name & " could not be updated."
                        Else
                            lblProxy.Text = lblProxy.Text & vbNewLine & "Structure: " & [Structure].Name & " updated from " & Math.Round(OldElev, 2).ToString & " to " & Math.Round(NewElev, 2).ToString
                        End If
                    End If
                    ReDim Preserve Dsque(DsCount)
                    Dsque(DsCount) = [Structure].Name
                    DsCount = DsCount + 1
                End If
            End If
            PipeCount = PipeCount + 1
        Loop
        ' After the run, Cancel becomes Close and OK is hidden, so the form cannot process again;
        ' the log stays visible.
        cmdCancel.Enabled = True
        cmdCancel.Text = "Close"
        cmdOk.Visible = False
        lblProxy.Text = lblProxy.Text & vbNewLine & "Processing Finished"

    End Sub

    ''' <summary>
    ''' Prompts for a selection limited to entities whose DXF type name is AECC_PIPE and turns each
    ''' ObjectId into its COM pipe through AcadObject. It returns Nothing when the prompt does not
    ''' end with OK.
    ''' </summary>
    Private Function ssGetFilter() As AeccPipe()
        Dim PipeColl As AeccPipe()
        Dim Count As Integer = 0
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim TmGr As Autodesk.AutoCAD.DatabaseServices.TransactionManager

        Dim acSSPrompt As PromptSelectionResult

        Dim sFltr(0) As TypedValue

        sFltr(0) = New TypedValue(DxfCode.Start, "AECC_PIPE")
        Dim selFilter As SelectionFilter = New SelectionFilter(sFltr)

        Dim Ops As PromptSelectionOptions = New PromptSelectionOptions

        Ops.MessageForAdding = "Select Pipes:"
        ' With duplicates allowed, the same pipe can be picked more than once and appears that
        ' many times in the result.
        Ops.AllowDuplicates = True
        acSSPrompt = ed.GetSelection(Ops, selFilter)

        If acSSPrompt.Status <> PromptStatus.OK Then
            Return Nothing
        End If
        Dim SelSet As SelectionSet = acSSPrompt.Value

        Dim idArr As ObjectId() = SelSet.GetObjectIds
        TmGr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager
        Dim TmAlign As Autodesk.AutoCAD.DatabaseServices.Transaction
        TmAlign = TmGr.StartTransaction()
        Try
            Dim AlignItem As ObjectId
            Dim Pipe As AeccPipe
            For Each AlignItem In idArr
                ' The third argument opens erased objects as well.
                Dim Align As Autodesk.AutoCAD.DatabaseServices.Entity = TmGr.GetObject(AlignItem, OpenMode.ForRead, True)
                Pipe = Align.AcadObject
                ' The array grows by one slot per ID, so its length equals the number of IDs
                ' selected.
                ReDim Preserve PipeColl(Count)
                PipeColl(Count) = Pipe
                Count += 1
            Next

        Finally
            ' The transaction is disposed without a commit; the objects are only read, so nothing
            ' is written back.
            TmAlign.Dispose()
        End Try
        Return PipeColl
    End Function

    ''' <summary>
    ''' Returns the first alignment whose name matches, searching site alignments before siteless
    ''' ones, or Nothing if none match.
    ''' </summary>
    Private Function GetAlignmentObjectFromName(Alignname As String) As AeccAlignment
        Dim Doc As Autodesk.AECC.Interop.UiLand.AeccDocument
        Doc = ceApp.AeccCOMApp.ActiveDocument
        Dim Site As AeccSite
        Dim Alignment As AeccAlignment

        For Each Site In Doc.Sites
            For Each Alignment In Site.Alignments
                If Alignment.Name = Alignname Then
                    Return Alignment
                End If
            Next
        Next

        For Each Alignment In Doc.AlignmentsSiteless
            If Alignment.Name = Alignname Then
                Return Alignment
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first profile of the given alignment with a matching name, or Nothing when none
    ''' match.
    ''' </summary>
    Private Function GetProfileObjectFromName(Profilename As String, AlignmentObject As AeccAlignment) As AeccProfile
        Dim Profile As AeccProfile
        ' Cycle through the profiles in the alignment
        For Each Profile In AlignmentObject.Profiles
            If Profile.Name = Profilename Then
                Return Profile
            End If
        Next

        Return Nothing
    End Function

    Private Sub cboAlignment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAlignment.SelectedIndexChanged
        Dim Alignment As AeccAlignment
        Dim Profile As AeccProfile

        Alignment = GetAlignmentObjectFromName(cboAlignment.Text)

        ' Clearing first removes the previous alignment's profiles; only finished ground profiles
        ' are listed, and the first is selected when any exist.
        cboProfile.Items.Clear()
        For Each Profile In Alignment.Profiles
            If Profile.Type = AeccProfileType.aeccFinishedGround Then
                cboProfile.Items.Add(Profile.Name)
            End If
        Next
        If cboProfile.Items.Count > 0 Then cboProfile.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Hides rather than closes, so the form and its state stay in memory for the caller.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

End Class
