' Builds a CSV report of how deep selected Civil 3D pipes lie below a chosen surface. It can also
' place note labels and X marks on the drawing. cmdOk_Click validates the dialog and opens a
' transaction, then PipeDepthReport chooses one of two ways to group the pipes. ProcessSinglePipe
' walks each pipe at the sample distance, takes surface elevation minus pipe top or invert
' elevation, and feeds each depth to the nested PipeDepthReportDataClass, which sorts depths into
' bins one report increment wide. Its four writers must run in the order PipeDepthReport uses:
' WriteData creates the file and the others append, and WriteStructureData removes duplicate
' structures before WriteStructureSummaryData totals them. Under Option Compare Text, every =
' comparison of strings in this file ignores case, including the exception message checks.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AECC.Interop.Pipe

Imports Autodesk.Civil.ApplicationServices

Imports Autodesk.Civil.DatabaseServices

Imports System.Windows.Forms
Imports System.Runtime.InteropServices ' for COM support

''' <summary>
''' Dialog that gathers the pipe selection, surface, output file, bin width, sample distance and
''' labelling options, then runs the whole report from its OK button.
''' </summary>
Public Class frmPipeDepthReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaced with a new instance at the start of each PipeDepthReport call. ProcessSinglePipe
    ''' and the writers reach it through this field rather than as a parameter, so it must be set
    ''' before any pipe is processed.
    ''' </summary>
    Private PipeDepthReportData As PipeDepthReportDataClass

    ''' <summary>
    ''' Pipe picker control that Load places on TabPage2 at runtime. cmdOk_Click reads its
    ''' SelectedPipes and casts each one to AeccPipe.
    ''' </summary>
    Private WithEvents SelectPipe2 As New ceSelectPipe2

    ''' <summary>
    ''' Collects pipe names and handles into parallel arrays, then validates in a fixed order:
    ''' pipes, surface, file name, report increment, sample distance. Only when all pass does it
    ''' lock the buttons and run PipeDepthReport inside a transaction. On success it reports to the
    ''' command line, may open the file, and closes the form; on a failed check it returns with the
    ''' dialog still open.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click

        Dim ListOfPipeNames() As String
        Dim ListOfPipeHandles() As String
        ' -1 means no pipe has been stored yet; after the loop it equals the pipe count minus one.
        ' With no selection, both arrays stay Nothing.
        Dim PipeCounter As Integer = -1


        For i As Integer = 0 To SelectPipe2.SelectedPipesCount - 1
            PipeCounter += 1
            ' Both arrays grow by one element per pipe, so a name and its handle always share the
            ' same index.
            ReDim Preserve ListOfPipeNames(PipeCounter)
            ReDim Preserve ListOfPipeHandles(PipeCounter)
            ListOfPipeNames(PipeCounter) = CType(SelectPipe2.SelectedPipes(i), Autodesk.AECC.Interop.Pipe.AeccPipe).Name
            ListOfPipeHandles(PipeCounter) = CType(SelectPipe2.SelectedPipes(i), Autodesk.AECC.Interop.Pipe.AeccPipe).Handle

        Next

        ' An empty selection switches the user to the tab holding the pipe picker, with no message
        ' box.
        If PipeCounter = -1 Then
            'no pipes were selected, go to Pipes Included Tab
            TabControl1.SelectedTab = TabPage2
            TabPage2.Select()
            Exit Sub
        End If

        If lstSurface.SelectedIndex = -1 Then
            'No surface was selected.   Display a message box
            TabControl1.SelectedTab = TabPage1
            TabPage1.Select()
            MsgBox("Please select which surface we should use to generate the depth report")
            Exit Sub
        End If

        ''check for a valid file name
        If txtFileName.Text = "" Then
            MsgBox("You must supply a file name for the report that will be created")
            Exit Sub
        ElseIf ReportIncrement.Text = "" Or IsNumeric(ReportIncrement.Text) = False Then
            MsgBox("The Report Increment must be a valid numeric value")
            Exit Sub
        ElseIf SampleDistance.Text = "" OrElse IsNumeric(SampleDistance.Text) = False OrElse CDbl(SampleDistance.Text) <= 0 Then
            MsgBox("The Sample Distance must be a valid numeric value greater than zero")
            Exit Sub
        End If

        ' "TOP" makes depths measure to the outside crown of the pipe; any other choice measures
        ' to the inside invert (see epDistance in ProcessSinglePipe).
        Dim TopOrBottomOption As String
        If rbTop.Checked = True Then
            TopOrBottomOption = "TOP"
        Else
            TopOrBottomOption = "BOTTOM"
        End If

        ' The buttons are locked because the DoEvents calls during processing keep the form
        ' responsive, and a second OK click would otherwise start another run.
        cmdOk.Enabled = False
        cmdCancel.Enabled = False
        cmdHelp.Enabled = False

        lblStatus.Text = "Working... please wait"

        ' Lets the status label repaint before the long work blocks the UI thread.
        System.Windows.Forms.Application.DoEvents()

        ' Only style names are read here; PipeDepthReport turns them into ObjectIds, and only for
        ' the options that are switched on.
        Dim GeneralNoteLabelStyleForPlaceOnPlan As String = ComboBoxGeneralNoteLabels.Text
        Dim GeneralNoteLabelStyleForPlaceMinCover As String = ComboBoxGeneralNoteLabelsMinCover.Text

        ' Note labels are opened through this transaction and are kept only if PipeDepthReport
        ' returns normally. An exception disposes the transaction without Commit, which aborts
        ' those changes; the buttons below are re-enabled either way.
        Try
        Using tran As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

            PipeDepthReport(ListOfPipeNames, ListOfPipeHandles, txtFileName.Text, CDbl(ReportIncrement.Text), _
                  TopOrBottomOption, chkOpenExcel.Checked, CDbl(SampleDistance.Text), lstSurface.SelectedItem.ToString,
                  CheckBoxPlaceAvgDepthOnPlan.Checked, GeneralNoteLabelStyleForPlaceOnPlan, CheckBoxShowMinCoverNotMet.Checked,
                  GeneralNoteLabelStyleForPlaceMinCover, TextBoxMinCover.Text.ToDouble, CheckBoxUseMinCoverGeneralNoteLabel.Checked,
                  CheckBoxUseMinCoverX.Checked)

            ' Commit is reached only if PipeDepthReport returns, so note labels and X text persist
            ' only for a completed report.
            tran.Commit()

        End Using
        Catch ex As System.IO.IOException
            ' The report file could not be created, as WriteData has shown; the dialog stays open.
            Exit Sub
        Finally


        ' Finally also runs after the Exit Sub in the Catch, so the status is cleared and the
        ' buttons come back whether the report succeeded or the file could not be created.
        lblStatus.Text = ""

        System.Windows.Forms.Application.DoEvents()

        cmdOk.Enabled = True
        cmdCancel.Enabled = True
        cmdHelp.Enabled = True
        End Try

        ' Reached only on success; an IOException has already left through Exit Sub, and any other
        ' exception leaves after Finally.
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "Report File Created - " & txtFileName.Text & vbCrLf)


        If chkOpenExcel.Checked Then
            ' Process.Start with a file path opens the file in whatever application the system
            ' associates with its extension.
            System.Diagnostics.Process.Start(txtFileName.Text)
        End If

        ' OK closes the form, while Cancel only hides it and keeps the instance and its field
        ' values.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Sets a default output path, lists the drawing's surfaces by name, swaps the pipe picker in
    ''' for the placeholder label, and fills both label-style combo boxes.
    ''' </summary>
    Private Sub frmPipeDepthReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim ManholeDocument As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument
        Dim i As Integer

        Dim DefaultFileName As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("dwgprefix").ToString

        ' The file name is appended directly, so the default relies on dwgprefix already ending
        ' with a path separator.
        DefaultFileName += "pipedepth.csv"
        txtFileName.Text = DefaultFileName

        Dim LandDocument As Autodesk.AECC.Interop.Land.AeccDatabase = ceApp.AeccCOMApp.ActiveDocument.Database

        Dim Surfaces As Autodesk.AECC.Interop.Land.AeccSurfaces = LandDocument.Surfaces
        Dim sfc As Autodesk.AECC.Interop.Land.AeccSurface
        ' The surface names listed here are the ones PipeDepthReport later passes to Surfaces.Item
        ' to find the surface again.
        For i = 0 To Surfaces.Count - 1
            sfc = Surfaces.Item(i)
            lstSurface.Items.Add(sfc.Name)
        Next

        ' lblProxy only marks the designer position; the picker copies its size, location and
        ' anchor and the label itself is hidden.
        lblProxy.Visible = False

        SelectPipe2.Size = lblProxy.Size
        SelectPipe2.Location = lblProxy.Location

        SelectPipe2.TabIndex = 1
        SelectPipe2.Anchor = lblProxy.Anchor

        TabPage2.Controls.Add(SelectPipe2)

        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim generalNoteLabelStyles = civDoc.GetGeneralNoteLabelStyles
        ' Both combo boxes get the same style names in the same order, which is why checking one
        ' box's count is enough below.
        For Each generalLabelStyleName In generalNoteLabelStyles.Keys
            ComboBoxGeneralNoteLabels.Items.Add(generalLabelStyleName)
            ComboBoxGeneralNoteLabelsMinCover.Items.Add(generalLabelStyleName)
        Next

        If ComboBoxGeneralNoteLabels.Items.Count > 0 Then
            ComboBoxGeneralNoteLabels.SelectedIndex = 0
            ComboBoxGeneralNoteLabelsMinCover.SelectedIndex = 0
        End If

    End Sub


    Private Sub cmdSelect_Click(sender As Object, e As EventArgs)
        Dim ManholeDocument As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument


        Dim csm As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim path0a, path0b, path36, path101

        csm = ManholeDocument.PipeNetworks.Item(0).Pipes.Item(0)
        path0a = csm.Item(0.0#)
        path0b = csm.Item(1.0#)

        path36 = csm.Item(36.0#)
        path101 = csm.Item(101.0#)

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Resolves the label style ids, creates fresh report data sized to the pipe count, looks up
    ''' the surface by name and processes the pipes. It then writes the four report sections in a
    ''' set order. Style ids stay ObjectId.Null when their option is off; the minimum-cover style is
    ''' looked up only when both the minimum-cover check and its note-label option are on.
    ''' </summary>
    Private Sub PipeDepthReport(ByVal ListOfPipeNames() As String, ByVal ListOfPipeHandles() As String, ByVal OutputFile As String, ByVal ReportIncrement As Double, ByVal TopOrBottomOption As String,
                                ByVal OpenExcel As Boolean, ByVal SteppingIncrement As Double, ByVal SurfaceName As String, ByRef shouldAddPlanLabel As Boolean,
                                ByRef avgDepthLblStyleName As String, ByRef shouldAddMinCoverLabel As Boolean, ByRef minCoverLblStyleName As String, ByRef minCover As Double,
                                ByRef placeMinCoverGeneralNote As Boolean, ByRef placeMinCoverX As Boolean)

        Dim doc = CivilApplication.ActiveDocument
        Dim avgDepthLblStyleObjId As ObjectId = ObjectId.Null
        Dim minCoverLblStyleObjId As ObjectId = ObjectId.Null

        If shouldAddPlanLabel Then
            avgDepthLblStyleObjId = doc.GetGeneralNoteLabelStyleObjId(avgDepthLblStyleName)
        End If

        If shouldAddMinCoverLabel And placeMinCoverGeneralNote Then
            minCoverLblStyleObjId = doc.GetGeneralNoteLabelStyleObjId(minCoverLblStyleName)
        End If

        ' The pipe count sets the fixed row capacity of every table in the data object, and the
        ' structure table gets two rows per pipe.
        PipeDepthReportData = New PipeDepthReportDataClass(ReportIncrement, SteppingIncrement, (UBound(ListOfPipeNames) + 1))


        '-- If we're doing null structures

        Dim ManholeDocument As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument

        Dim currentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
        Dim CurrentSurface As Autodesk.AECC.Interop.Land.AeccSurface

        Dim AeccCOMApp As Autodesk.AECC.Interop.UiLand.IAeccDocument = ceApp.AeccCOMApp.ActiveDocument
        ' Looks the surface up by the name chosen in lstSurface, which Load filled from this same
        ' collection.
        CurrentSurface = AeccCOMApp.Surfaces.Item(SurfaceName)

        ' With the checkbox on, pipes are first sorted into runs of connected pipes and checked as
        ' groups; otherwise every selected pipe goes into one temporary run.
        If CheckBoxIgnoreNullStructures.Checked Then
            ProcessPipesWithNullCheck(ListOfPipeNames, ListOfPipeHandles, TopOrBottomOption, SteppingIncrement, shouldAddPlanLabel, shouldAddMinCoverLabel, minCover,
                                      avgDepthLblStyleObjId, minCoverLblStyleObjId, ManholeDocument, currentPipe, CurrentPipeNetwork, CurrentSurface, placeMinCoverGeneralNote, placeMinCoverX)
        Else
            'If we're not doing null structures
            ProcessPipesWithoutNullCheck(ListOfPipeNames, ListOfPipeHandles, TopOrBottomOption, SteppingIncrement, shouldAddPlanLabel, shouldAddMinCoverLabel, minCover,
                                         avgDepthLblStyleObjId, minCoverLblStyleObjId, ManholeDocument, CurrentPipeNetwork, CurrentSurface, placeMinCoverGeneralNote, placeMinCoverX)

        End If


        lblStatus.Text = "Working... please wait...writing pipe details report"
        System.Windows.Forms.Application.DoEvents()

        ' WriteData opens the file without append, so it always starts a new file. If creation
        ' fails it rethrows the IOException to cmdOk_Click, so the three appending writers below
        ' never run.
        PipeDepthReportData.WriteData(OutputFile)


        lblStatus.Text = "Working... please wait...writing structure details report"
        System.Windows.Forms.Application.DoEvents()

        ' Must come before WriteStructureSummaryData, because it removes duplicate structures from
        ' the collection that the structure summary then counts.
        PipeDepthReportData.WriteStructureData(OutputFile)

        lblStatus.Text = "Working... please wait...writing pipe summary report"
        System.Windows.Forms.Application.DoEvents()

        PipeDepthReportData.WriteSummaryData(OutputFile)

        lblStatus.Text = "Working... please wait...writing structure summary report"
        System.Windows.Forms.Application.DoEvents()

        PipeDepthReportData.WriteStructureSummaryData(OutputFile)

    End Sub

    ''' <summary>
    ''' Turns each handle back into an AeccPipe in the active document, wraps them all in one
    ''' temporary PipeRun, and processes each item returned for that run. The progress total shown
    ''' is the number of selected pipes, which can differ from the number of items processed.
    ''' </summary>
    Private Sub ProcessPipesWithoutNullCheck(ByVal ListOfPipeNames() As String, ByVal ListOfPipeHandles() As String, ByVal TopOrBottomOption As String, ByVal SteppingIncrement As Double,
                                             ByRef shouldAddPlanLabel As Boolean, ByRef shouldAddMinCoverLabel As Boolean, ByRef minCover As Double,
                                             ByRef avgDepthLblStyleObjId As ObjectId, ByRef minCoverLblStyleObjId As ObjectId, ByVal doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument,
                                             ByRef CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork, ByVal CurrentSurface As Autodesk.AECC.Interop.Land.AeccSurface, ByRef placeMinCoverGeneralNote As Boolean, ByRef placeMinCoverX As Boolean)

        Dim current As Integer = 1
        Dim pipeRunPipeList As New List(Of PipeRunPipe)
        pipeRunPipeList = (From p As String In ListOfPipeHandles Select New PipeRunPipe(CType(ceApp.AeccCOMApp.ActiveDocument.HandleToObject(p), AeccPipe))).ToList
        Dim exportPipeGroups = PipeImportExportItem.GetSelectedPipesListAsPipeImportExportItems(New PipeRun("Temp") With {.PipeRunPipeList = pipeRunPipeList})
        For Each pipeExportGroup In exportPipeGroups

            'status box - update progress report on form
            lblStatus.Text = "Working... please wait..." & current.ToString & " of " & (UBound(ListOfPipeNames) + 1).ToString & "..." & pipeExportGroup.Name
            System.Windows.Forms.Application.DoEvents()

            'call the pipeexportgroup code here

            ProcessSinglePipe(pipeExportGroup, CurrentSurface, SteppingIncrement,
                                    TopOrBottomOption, shouldAddPlanLabel, avgDepthLblStyleObjId, shouldAddMinCoverLabel, minCoverLblStyleObjId,
                                    minCover, placeMinCoverGeneralNote, placeMinCoverX)
            current = current + 1

        Next

    End Sub

    ''' <summary>
    ''' Sorts the pipes into runs and processes the items of each run. Every pipe of every item in a
    ''' run is pooled into one list first. An item is processed only while its first pipe is still
    ''' in that pool, which GetConnectedPipes is given along with the list of pipes not yet loaded.
    ''' </summary>
    Private Sub ProcessPipesWithNullCheck(ByVal ListOfPipeNames() As String, ByVal ListOfPipeHandles() As String, ByVal TopOrBottomOption As String, ByVal SteppingIncrement As Double,
                                          ByRef shouldAddPlanLabel As Boolean, ByRef shouldAddMinCoverLabel As Boolean, ByRef minCover As Double,
                                          ByRef avgDepthLblStyleObjId As ObjectId, ByRef minCoverLblStyleObjId As ObjectId, ByVal doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument, ByRef CurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe,
                                          ByRef CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork, ByVal CurrentSurface As Autodesk.AECC.Interop.Land.AeccSurface, ByRef placeMinCoverGeneralNote As Boolean, ByRef placeMinCoverX As Boolean)

        Dim current As Integer = 1
        Dim PipeRunPipeList As New List(Of PipeRunPipe)
        PipeRunPipeList = (From p As String In ListOfPipeHandles Select New PipeRunPipe(CType(ceApp.AeccCOMApp.ActiveDocument.HandleToObject(p), AeccPipe))).ToList
        'Group Pipes into Sets of Connected Pipes
        Dim pipeRunList = PipeRun.SortProvidedAeccPipesIntoRuns(PipeRunPipeList)
        ' pipeRunList -- A list of "PipeRuns"
        Dim allConnectedPipeList = PipeImportExportProcessItems.Get_Array_of_Not_Loaded_Pipes()
        For Each currentPipeRun In pipeRunList

            Dim exportPipeGroups = PipeImportExportItem.GetSelectedPipesListAsPipeImportExportItems(currentPipeRun)

            Dim duplicateExportedPipeGroups As New List(Of PipeRunPipe)
            Dim combinedConnectedExportedPipeGroups As New List(Of PipeRunPipe)
            For Each connectedExportGroup As PipeImportExportItem In exportPipeGroups
                combinedConnectedExportedPipeGroups.AddRange(connectedExportGroup.ExportPipeGroup)
                duplicateExportedPipeGroups.AddRange(connectedExportGroup.ExportPipeGroup)
            Next
            ' The Try covers one run: an exception ends the rest of that run's items, shows one
            ' message, and the loop moves on to the next run.
            Try
                For Each pipeExportGroup In exportPipeGroups

                    If combinedConnectedExportedPipeGroups.Contains(pipeExportGroup.ExportPipeGroup(0)) Then

                        pipeExportGroup.GetConnectedPipes(combinedConnectedExportedPipeGroups, True, allConnectedPipeList)

                        'status box - update progress report on form
                        lblStatus.Text = "Working... please wait..." & current.ToString & " of " & (UBound(ListOfPipeNames) + 1).ToString & "..." & pipeExportGroup.Name
                        System.Windows.Forms.Application.DoEvents()

                        'call the pipeexportgroup code here
                        ProcessSinglePipe(pipeExportGroup, CurrentSurface, SteppingIncrement,
                                          TopOrBottomOption, shouldAddPlanLabel, avgDepthLblStyleObjId, shouldAddMinCoverLabel, minCoverLblStyleObjId,
                                          minCover, placeMinCoverGeneralNote, placeMinCoverX)
                        current = current + 1

                    End If
                Next
            Catch ex As System.Exception
                ' These checks compare the exception text exactly apart from letter case, so the
                ' message wording raised by the grouping code and these strings must stay in step.
                If ex.Message = "Alignment Name Different" Then
                    Util.MessageBoxError("Connected pipes joined by null structure possess different alignments.")
                ElseIf ex.Message = "Diameter Different" Then
                    Util.MessageBoxError("Connected pipes joined by null structure possess different diameters or widths.")
                ElseIf ex.Message = "Height Different" Then
                    Util.MessageBoxError("Connected pipes joined by null structure possess different heights.")
                ElseIf ex.Message = "Wall Thickness Different" Then
                    Util.MessageBoxError("Connected pipes joined by null structure possess different wall thicknesses.")
                ElseIf ex.Message = "Has Duplicate Area XData" Then
                    Util.MessageBoxError("Connected pipes joined by null structure possess different Area Information.")
                Else
                    Util.MessageBoxError("Error in command.")
                End If
            End Try
        Next


    End Sub

    ''' <summary>
    ''' Measures one item, which may be several pipes joined end to end. It records the item's row,
    ''' samples every pipe in it, and adds each depth to the bins. It can also mark shallow points,
    ''' and at the end it stores the average, minimum and maximum and records the end structures.
    ''' The totals and the min/max run across all pipes of the item.
    ''' </summary>
    Private Sub ProcessSinglePipe(ByVal CurrentPipe As PipeImportExportItem, ByVal CurrentSurface As Autodesk.AECC.Interop.Land.AeccSurface, ByVal SteppingIncrement As Double, ByVal TopOrBottom As String, ByRef shouldAddPlanLabel As Boolean, ByRef genNoteLblStyleObjId As ObjectId,
                                  ByRef shouldAddMinCoverLabel As Boolean, ByRef genNoteLbelStyleMinCoverObjId As ObjectId, ByRef minCover As Double, placeMinCoverGeneralNote As Boolean, placeMinCoverX As Boolean)

        Dim IncrementParam As Double
        Dim StationElevation, PipeElevation, epDistance As Double

        Dim TotalDepth As Double = 0.0
        Dim NumberOfPoints As Integer = 0
        Dim CurrentParameter As Double = 0

        Dim Dpth As Double
        Dim ptOnAlign As Point3d

        ' Shifts the sampled elevation to the measured face. With TOP and an outer size of 1.5 the
        ' offset is +0.75, so depth is taken to the crown. With BOTTOM and an inner size of 1.25
        ' it is -0.625, measuring to the invert.
        If TopOrBottom = "TOP" Then
            epDistance = CurrentPipe.OuterDiameterOrWidth / 2
        Else
            epDistance = -1 * (CurrentPipe.InnerDiameterOrWidth / 2)
        End If

        Dim strtManholeName As String = ""
        Dim endManholeName As String = ""

        ' An InvalidCastException while reading either structure leaves both names empty, even if
        ' the start name had already been read.
        Try
            If CurrentPipe.StartStructure IsNot Nothing Then
                strtManholeName = CurrentPipe.StartStructure.Name
            End If
            If CurrentPipe.EndStructure IsNot Nothing Then
                endManholeName = CurrentPipe.EndStructure.Name
            End If
        Catch ex As InvalidCastException
            strtManholeName = ""
            endManholeName = ""
        End Try


        ' The material comes from the first pipe in the item only, so every pipe of a joined item
        ' reports under that material.
        PipeDepthReportData.AddPipeData(CurrentPipe.Name, CStr(CurrentPipe.InnerDiameterOrWidth), strtManholeName,
                                        endManholeName, GetPipePartDataMaterial(CurrentPipe.ExportPipeGroup(0).pipeAeccObj), CStr(CurrentPipe.Length3D))

        ' These start values are replaced by the first counted sample. If no sample is counted,
        ' both are reported as 0.
        Dim tmpMinD As Double = 9999999
        Dim tmpMaxD As Double = 0.0

        For Each cnctdPp As PipeRunPipe In CurrentPipe.ExportPipeGroup

            ' The loop treats the pipe parameter as running from 0 to 1. With a sample distance of
            ' 2.5 on a pipe 10 long, the step is 0.25, giving samples at 0, 0.25, 0.5 and 0.75.
            ' The end point at 1.0 is never sampled.
            IncrementParam = SteppingIncrement / cnctdPp.pipeAeccObj.Length3D
            ' The parameter restarts for each pipe in the item, because each pipe has its own 0 to
            ' 1 range.
            CurrentParameter = 0

            Dim coords(2) As Double


            Dim cp As Autodesk.Civil.DatabaseServices.Pipe = cnctdPp.pipeAeccObj.GetNETPipe

            While CurrentParameter < 1.0
                ptOnAlign = cp.GetPointAtParam(CurrentParameter)

                PipeElevation = ptOnAlign.Coordinate(2) + epDistance
                Try
                    ' A point that FindElevationAtXY cannot resolve throws, and the catch turns it
                    ' into the -99999 value. The test below then drops that sample from the
                    ' totals, the bins and the labels.
                    StationElevation = CurrentSurface.FindElevationAtXY(ptOnAlign.Coordinate(0), ptOnAlign.Coordinate(1))
                Catch ex2 As System.Exception
                    StationElevation = -99999
                End Try
                If StationElevation > -90000.0 Then
                    ' Positive depth means the surface is above the measured face; a negative
                    ' depth (face above ground) falls into the first bin.
                    Dpth = StationElevation - PipeElevation
                    If Dpth > 50 Then
                        Dpth = Dpth
                    End If

                    coords(0) = ptOnAlign.Coordinate(0)
                    coords(1) = ptOnAlign.Coordinate(1) + 10
                    coords(2) = ptOnAlign.Coordinate(2)

                    ' Only samples that found the surface are counted, so the average below covers
                    ' the reachable part of the pipe.
                    TotalDepth = TotalDepth + Dpth
                    NumberOfPoints = NumberOfPoints + 1


                    ' Each counted sample adds one sample distance of length to the bin holding
                    ' its depth, so bin values are lengths, not counts.
                    PipeDepthReportData.AddData(CurrentPipe.Name, CStr(CurrentPipe.InnerDiameterOrWidth), GetPipePartDataMaterial(CurrentPipe.ExportPipeGroup(0).pipeAeccObj), Dpth)

                    If shouldAddMinCoverLabel Then
                        ' A label and/or an X is placed at every sample shallower than minCover,
                        ' not once per pipe; the label text is the depth to three decimals.
                        If Dpth < minCover Then
                            Dim valToDisplay As String = Format(Dpth, "0.000")
                            If placeMinCoverGeneralNote Then
                                CreateGeneralNoteLabel(genNoteLbelStyleMinCoverObjId, valToDisplay, New Point3d(ptOnAlign.Coordinate(0), ptOnAlign.Coordinate(1), ptOnAlign.Coordinate(2)))
                            End If
                            If placeMinCoverX Then

                                Dim cs = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem
                                Dim csys As CoordinateSystem3d = cs.CoordinateSystem3d

                                Dim d2Pdt As Vector3d = cp.GetSecondDerivative(CurrentParameter)
                                ' The angle is measured from the world X axis to the current UCS X
                                ' axis about world Z, so the X text lines up with the user's
                                ' coordinate system.
                                Dim rotWrtNorth As Double = Vector3d.XAxis.GetAngleTo(csys.Xaxis, Vector3d.ZAxis)
                                ' The X is placed at the sample point, and its height comes from
                                ' the outer size of the individual pipe being sampled.
                                CreateXText(New Point3d(ptOnAlign.Coordinate(0), ptOnAlign.Coordinate(1), ptOnAlign.Coordinate(2)), cp.OuterDiameterOrWidth, rotWrtNorth)

                            End If
                        End If
                    End If

                    ' The minimum starts at 9999999, so the first counted depth always replaces
                    ' it.
                    If Dpth < tmpMinD Then
                        tmpMinD = Dpth
                    End If
                    If Dpth > tmpMaxD Then
                        tmpMaxD = Dpth
                    End If
                Else
                    NumberOfPoints = NumberOfPoints
                End If
                CurrentParameter = CurrentParameter + IncrementParam
            End While

        Next

        Dim AverageDepth As String = ""
        ' Without any counted sample, the average stays an empty string and the minimum is reset
        ' to 0; the maximum is still 0 from its start value.
        If NumberOfPoints > 0 Then
            AverageDepth = Format((TotalDepth / NumberOfPoints), "0.000")
        Else
            tmpMinD = 0.0
        End If


        PipeDepthReportData.UpdatePipeStatistics(CurrentPipe.Name, AverageDepth, tmpMinD, tmpMaxD)

        ' The average-depth label is placed only when the option is on and at least one sample was
        ' counted.
        If shouldAddPlanLabel And NumberOfPoints > 0 Then
            CreateGeneralNoteLabel(CurrentPipe, genNoteLblStyleObjId, 0.5, AverageDepth)
        End If


        ' Records the start and end structures of the item for the structure sections of the
        ' report.
        PipeDepthReportData.ProcessStructure(CurrentPipe, (TotalDepth / NumberOfPoints))

    End Sub

    ''' <summary>
    ''' Places the label halfway along the first pipe of the item (parameter 0.5 here) and passes it
    ''' to the point-based overload.
    ''' </summary>
    Private Shared Sub CreateGeneralNoteLabel(ByVal CurrentPipe As PipeImportExportItem, ByVal genNoteLblStyleObjId As ObjectId, ByVal lblLocationParam As Double,
                                              ByVal lblOverride As String)
        Dim netPipe = CurrentPipe.FirstPipe.pipeAeccObj.GetNETPipe
        Dim lblPt = netPipe.GetPointAtParam(lblLocationParam)
        CreateGeneralNoteLabel(genNoteLblStyleObjId, lblOverride, lblPt)
    End Sub

    ''' <summary>
    ''' Creates a note label at the point with the given style and overwrites its first text
    ''' component with the supplied text. If the style has no text components, the label shows the
    ''' style's own text. GetObject needs a top transaction, which is the one cmdOk_Click keeps open
    ''' for the whole report.
    ''' </summary>
    Private Shared Sub CreateGeneralNoteLabel(ByVal genNoteLblStyleObjId As ObjectId,
                                              ByVal lblOverride As String, ByVal lblPt As Point3d)
        Dim generalNoteLabelStyleObjId = NoteLabel.Create(
               lblPt, genNoteLblStyleObjId, ObjectId.Null)
        ' note label id at lblLocParam, and get all the text component specific to NoteLabel

        Dim generalNoteLabel = DirectCast(generalNoteLabelStyleObjId.GetObject(OpenMode.ForWrite), NoteLabel)
        Dim textCompIds = generalNoteLabel.GetTextComponentIds
        If textCompIds.Count > 0 Then
            generalNoteLabel.SetTextComponentOverride(textCompIds.Item(0), lblOverride)
        End If
    End Sub

    ''' <summary>
    ''' Adds a centred "X" text 1.25 times the pipe size, so a pipe of 0.8 gets text 1.0 high. The
    ''' builder is started before the text is added and committed after.
    ''' </summary>
    Private Shared Sub CreateXText(ByVal lblPt As Point3d, ByVal pipeDiameterOrWidth As Double, ByVal pipeRotation As Double)
        Dim dwg As Database = HostApplicationServices.WorkingDatabase
        Using compBldr = New CompBldrCurSpace(dwg)
            compBldr.Start()
            Dim annoText = New DBText
            annoText.Position = lblPt
            annoText.Rotation = pipeRotation
            annoText.Height = pipeDiameterOrWidth * 1.25
            annoText.Justify = AttachmentPoint.MiddleCenter
            ' With MiddleCenter justification, DBText is placed by its alignment point, so setting
            ' it to the same point as Position centres the X on the sample.
            annoText.AlignmentPoint = lblPt
            annoText.TextString = "X"
            compBldr.AddToDb(annoText)
            compBldr.Commit()

        End Using


    End Sub

    ''' <summary>
    ''' Returns the Tag of the first part-data field named MATERIAL or MAT in any letter case. A
    ''' pipe with neither field gives an empty string, which then becomes its material in the
    ''' reports.
    ''' </summary>
    Private Function GetPipePartDataMaterial(ByVal currentpipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As String
        Dim FieldName As String
        For i As Integer = 0 To currentpipe.PartDataRecord.Count - 1
            FieldName = currentpipe.PartDataRecord.Item(i).Name
            If FieldName.ToUpper = "MATERIAL" Or FieldName.ToUpper = "MAT" Then
                Return currentpipe.PartDataRecord.Item(i).Tag.ToString
            End If
        Next
        Return ""
    End Function


    Private Sub debugline(ByVal startpt() As Double, ByVal endpt() As Double)
        Dim vnp(5) As Double

        vnp(0) = startpt(0)
        vnp(1) = startpt(1)
        vnp(2) = startpt(2)

        vnp(3) = endpt(0)
        vnp(4) = endpt(1)
        vnp(5) = endpt(2)

        ceApp.AeccCOMApp.ActiveDocument.Database.ModelSpace.Add3DPoly(vnp)

    End Sub

    ''' <summary>
    ''' The chosen path replaces the file name only when the user confirms; cancelling keeps the
    ''' current text.
    ''' </summary>
    Private Sub cmdBrowse_Click(sender As Object, e As EventArgs) Handles cmdBrowse.Click
        Dim saveFileDialog1 As New SaveFileDialog()

        saveFileDialog1.Filter = "Pipe Export CSV File(*.csv)|*.csv"
        saveFileDialog1.Title = "Please specify your export file:"
        saveFileDialog1.DefaultExt = ".csv"

        If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            txtFileName.Text = saveFileDialog1.FileName

        End If
        saveFileDialog1.Dispose()
        saveFileDialog1 = Nothing

    End Sub

    ''' <summary>
    ''' Looks the help file up on the AutoCAD support paths and opens its pipe-depth topic. An
    ''' AutoCAD runtime exception, for example from a failed file search, is ignored, so no help
    ''' appears.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim db As Database = ceDatabase.GetCurDwg
        Try
            Dim chmLoc As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
            Help.ShowHelp(cmdHelp, chmLoc, "pipe-depth.htm")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' The style list is usable only while average-depth labels are switched on.
    ''' </summary>
    Private Sub CheckBoxPlaceAvgDepthOnPlan_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPlaceAvgDepthOnPlan.CheckedChanged
        ComboBoxGeneralNoteLabels.Enabled = CheckBoxPlaceAvgDepthOnPlan.Checked
    End Sub

    ''' <summary>
    ''' All the minimum-cover inputs follow this one checkbox, so none of them can be set while the
    ''' check is off.
    ''' </summary>
    Private Sub CheckBoxShowMinCoverNotMet_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxShowMinCoverNotMet.CheckedChanged
        TextBoxMinCover.Enabled = CheckBoxShowMinCoverNotMet.Checked
        ComboBoxGeneralNoteLabelsMinCover.Enabled = CheckBoxShowMinCoverNotMet.Checked
        CheckBoxUseMinCoverX.Enabled = CheckBoxShowMinCoverNotMet.Checked
        CheckBoxUseMinCoverGeneralNoteLabel.Enabled = CheckBoxShowMinCoverNotMet.Checked
    End Sub

    ''' <summary>
    ''' Collects the report data and writes it as CSV sections. Pipe rows and size-and-material
    ''' summary rows share one set of depth bins. Structures are kept in a collection and binned
    ''' into a separate set of columns only when the structure summary is built. Row capacity is
    ''' fixed at construction, while bin columns grow as deeper values arrive.
    ''' </summary>
    Private Class PipeDepthReportDataClass


        ''' <summary>
        ''' One row per pipe or joined item. Size and length are kept as text, and DepthAverage
        ''' holds the average already formatted to three decimals.
        ''' </summary>
        Private Structure PipeListStructure
            Dim Name As String
            Dim PipeSize As String
            Dim FromMH As String
            Dim ToMH As String
            Dim Length As String
            Dim Material As String
            Dim DepthAverage As String
            Dim MinDepth As Double
            Dim MaxDepth As Double
        End Structure

        Private Structure PipeSummaryTableStructure
            Dim PipeSize As String
            Dim Material As String
        End Structure

        ''' <summary>
        ''' One row per distinct combination of structure size, description and cover type, with the
        ''' summed depth and the number of structures.
        ''' </summary>
        Private Structure StructureSummaryTableStructure
            Dim StructureSize As String
            Dim Description As String
            Dim CoverType As String
            Dim TotalVerticalDepth As Double
            Dim StructureCount As Integer
        End Structure

        ''' <summary>
        ''' Row i of NameList describes the same pipe as row i of CountList.
        ''' </summary>
        Dim NameList() As PipeListStructure
        ''' <summary>
        ''' One depth bin: its lower and upper bounds and the amount accumulated in it, which is
        ''' length for pipe tables and a count for the structure table.
        ''' </summary>
        Private Structure ResultListStructure
            Dim StartRange As Double
            Dim EndRange As Double
            Dim Number As Double

        End Structure
        ''' <summary>
        ''' Indexed as (row, column). Columns are the second dimension because ReDim Preserve can
        ''' only resize the last dimension, and columns are the part that grows.
        ''' </summary>
        Dim CountList(,) As ResultListStructure

        ''' <summary>
        ''' LastRowUsed is the highest filled row of NameList; MaxColumnIndex is the highest bin
        ''' column allocated in CountList and PipeSummaryCountList.
        ''' </summary>
        Dim LastRowUsed As Integer
        Dim MaxColumnIndex As Integer

        Dim PipeSummaryTable() As PipeSummaryTableStructure
        Dim PipeSummaryCountList(,) As ResultListStructure

        Dim PipeSummaryLastRowUsed As Integer
        Dim PipeSummaryMaxColumnIndex As Integer

        Dim StructureSummaryTable() As StructureSummaryTableStructure
        Dim StructureSummaryCountList(,) As ResultListStructure

        Dim StructureSummaryLastRowUsed As Integer
        Dim StructureSummaryMaxColumnIndex As Integer

        ''' <summary>
        ''' The highest row index the pipe and summary tables can hold, fixed at the pipe count
        ''' minus one.
        ''' </summary>
        Dim MaxRowIndex As Integer

        Dim ReportIncrement As Double
        Dim SamplingDistance As Double

        ''' <summary>
        ''' Holds every structure met at a pipe end, in order of processing and with repeats, until
        ''' WriteStructureData removes the repeats.
        ''' </summary>
        Dim ManHoles As Collection

        ''' <summary>
        ''' With 3 pipes and an increment of 2, MaxRowIndex is 2: NameList holds rows 0 to 2, the
        ''' structure tables rows 0 to 5, and every row starts with one bin from 0 to 2.
        ''' </summary>
        Public Sub New(MyReportIncrement As Double, SampleDistance As Double, MaxNumberPipes As Integer)

            ReportIncrement = MyReportIncrement
            SamplingDistance = SampleDistance

            ' -1 marks the tables as empty, so the scan loops over 0 To LastRowUsed do nothing at
            ' first. Column 0 exists from the start.
            LastRowUsed = -1
            MaxColumnIndex = 0

            PipeSummaryLastRowUsed = -1
            PipeSummaryMaxColumnIndex = -1


            MaxRowIndex = MaxNumberPipes - 1

            ReDim NameList(MaxRowIndex)
            ReDim CountList(MaxRowIndex, 0)
            ReDim PipeSummaryTable(MaxRowIndex)
            ReDim PipeSummaryCountList(MaxRowIndex, 0)


            ' Two rows per pipe, one for each end structure it can have.
            ReDim StructureSummaryTable(MaxRowIndex * 2 + 1)
            ReDim StructureSummaryCountList(MaxRowIndex * 2 + 1, 0)

            StructureSummaryLastRowUsed = -1

            For j As Integer = 0 To MaxRowIndex
                CountList(j, 0).StartRange = 0
                CountList(j, 0).EndRange = ReportIncrement
                CountList(j, 0).Number = 0

                PipeSummaryCountList(j, 0).StartRange = 0
                PipeSummaryCountList(j, 0).EndRange = ReportIncrement
                PipeSummaryCountList(j, 0).Number = 0
            Next

            ' StructureSummaryMaxColumnIndex keeps its default of 0, matching this single prepared
            ' structure column.
            For j As Integer = 0 To (MaxRowIndex * 2) + 1
                StructureSummaryCountList(j, 0).StartRange = 0
                StructureSummaryCountList(j, 0).EndRange = ReportIncrement
                StructureSummaryCountList(j, 0).Number = 0
            Next

            ManHoles = New Collection

        End Sub

        ''' <summary>
        ''' Finds the pipe's row by name or appends a new one; an existing row keeps its first
        ''' details. It then makes sure a summary row exists for the size and material pair, so the
        ''' summary rows appear in the order pipes are first added.
        ''' </summary>
        Public Sub AddPipeData(ByVal Name As String, ByVal PipeSize As String, ByVal FromMH As String, ByVal ToMH As String, ByVal Material As String, ByVal Length As String)

            Dim RowNumber As Integer = -1

            'please note:  there is only one material for a pipe.

            For i = 0 To LastRowUsed

                ' The loop does not stop at a match, but names in NameList are unique, so at most
                ' one row matches.
                If NameList(i).Name = Name Then
                    RowNumber = i
                End If
            Next

            If RowNumber = -1 Then
                LastRowUsed = LastRowUsed + 1
                NameList(LastRowUsed).Name = Name
                NameList(LastRowUsed).PipeSize = PipeSize
                NameList(LastRowUsed).Material = Material
                NameList(LastRowUsed).FromMH = FromMH
                NameList(LastRowUsed).ToMH = ToMH


                NameList(LastRowUsed).Length = Length

                RowNumber = LastRowUsed
            End If

            'Update Pipe Summary Data
            RowNumber = -1

            'please note:  there is only one material for a pipe.

            For i = 0 To PipeSummaryLastRowUsed

                If PipeSummaryTable(i).PipeSize = PipeSize And PipeSummaryTable(i).Material = Material Then
                    RowNumber = i
                End If
            Next

            If RowNumber = -1 Then
                PipeSummaryLastRowUsed = PipeSummaryLastRowUsed + 1

                PipeSummaryTable(PipeSummaryLastRowUsed).PipeSize = PipeSize
                PipeSummaryTable(PipeSummaryLastRowUsed).Material = Material
                RowNumber = PipeSummaryLastRowUsed

            End If


        End Sub

        ''' <summary>
        ''' Stores the average, minimum and maximum on the pipe's row; a name with no row is
        ''' ignored.
        ''' </summary>
        Public Sub UpdatePipeStatistics(ByVal Name As String, ByVal DepthAverage As String, ByVal MinimumDepth As Double, ByVal MaximumDepth As Double)

            Dim RowNumber As Integer = -1

            'please note:  there is only one material for a pipe.

            For i = 0 To LastRowUsed

                If NameList(i).Name = Name Then
                    RowNumber = i
                End If
            Next

            If RowNumber <> -1 Then
                NameList(RowNumber).DepthAverage = DepthAverage
                NameList(RowNumber).MinDepth = MinimumDepth
                NameList(RowNumber).MaxDepth = MaximumDepth
            End If

        End Sub


        ''' <summary>
        ''' Finds or creates the bin for the depth, then adds one sampling distance to it in both
        ''' the pipe's row and its size and material summary row. Both tables use the same column,
        ''' since FindColumnIndex grows them together.
        ''' </summary>
        Public Sub AddData(ByVal Name As String, ByVal PipeSize As String, ByVal Material As String, ByVal Depth As Double)
            'first, find the column index

            Dim Column As Integer
            Column = FindColumnIndex(Depth)

            Dim RowNumber As Integer
            RowNumber = FindRowIndex(Name)

            CountList(RowNumber, Column).Number = CountList(RowNumber, Column).Number + SamplingDistance


            Dim SummaryRowNumber As Integer
            SummaryRowNumber = FindSummaryRowIndex(PipeSize, Material)

            PipeSummaryCountList(SummaryRowNumber, Column).Number = PipeSummaryCountList(SummaryRowNumber, Column).Number + SamplingDistance

        End Sub


        ''' <summary>
        ''' Walks the bins from column 0 while the value is above the current upper bound, adding
        ''' bins as needed to both pipe tables. With an increment of 2, a depth of 5.3 creates bins
        ''' 2–4 and 4–6 and returns column 2. A depth of exactly 2 stays in column 0, because the
        ''' test is strictly greater. Growth stops at 50 columns: a deeper value steps back to
        ''' column 49 and stretches that bin's upper bound to the value. With an increment of 1, a
        ''' depth of 62.5 makes the last bin 49–62.5.
        ''' </summary>
        Private Function FindColumnIndex(ByVal TargetValue As Double) As Integer

            Dim ColNumber As Integer = 0
            Dim tmpEnd As Double = CountList(0, 0).EndRange


            While TargetValue > tmpEnd
                ColNumber = ColNumber + 1
                If ColNumber > MaxColumnIndex Then
                    If ColNumber < 50 Then
                        ReDim Preserve CountList(MaxRowIndex, ColNumber)
                        ReDim Preserve PipeSummaryCountList(MaxRowIndex, ColNumber)

                        MaxColumnIndex = ColNumber
                        For j As Integer = 0 To MaxRowIndex
                            ' Each new bin starts where the previous one ended, so the bins stay
                            ' contiguous and the same in every row.
                            CountList(j, MaxColumnIndex).StartRange = tmpEnd
                            CountList(j, MaxColumnIndex).EndRange = tmpEnd + ReportIncrement
                            CountList(j, MaxColumnIndex).Number = 0

                            PipeSummaryCountList(j, MaxColumnIndex).StartRange = tmpEnd
                            PipeSummaryCountList(j, MaxColumnIndex).EndRange = tmpEnd + ReportIncrement
                            PipeSummaryCountList(j, MaxColumnIndex).Number = 0
                        Next

                    Else
                        ColNumber = ColNumber - 1
                        CountList(MaxRowIndex, ColNumber).EndRange = TargetValue
                        PipeSummaryCountList(MaxRowIndex, ColNumber).EndRange = TargetValue
                        For j As Integer = 0 To MaxRowIndex
                            CountList(j, MaxColumnIndex).EndRange = TargetValue
                            PipeSummaryCountList(j, MaxColumnIndex).EndRange = TargetValue
                        Next
                    End If

                End If
                ' The bounds are read from row 0 only, which works because every row gets the same
                ' bounds.
                tmpEnd = CountList(0, ColNumber).EndRange

            End While

            Return ColNumber
        End Function

        ''' <summary>
        ''' Returns the row for a pipe name and appends a blank row if the name is new. AddPipeData
        ''' normally runs first for each pipe, so the lookup usually finds the row it made.
        ''' </summary>
        Private Function FindRowIndex(ByVal TargetName As String) As Integer

            Dim RowNumber As Integer
            RowNumber = -1
            For j As Integer = 0 To LastRowUsed
                If NameList(j).Name = TargetName Then
                    RowNumber = j
                End If
            Next

            If RowNumber = -1 Then
                LastRowUsed = LastRowUsed + 1
                NameList(LastRowUsed).Name = TargetName
                NameList(LastRowUsed).PipeSize = ""
                NameList(LastRowUsed).FromMH = ""
                NameList(LastRowUsed).ToMH = ""
                NameList(LastRowUsed).Length = ""

                RowNumber = LastRowUsed
            End If

            Return RowNumber

        End Function

        ''' <summary>
        ''' Returns the summary row for a size and material pair, appending a new row when the pair
        ''' has not been seen.
        ''' </summary>
        Private Function FindSummaryRowIndex(ByVal PipeSize As String, ByVal Material As String) As Integer

            Dim RowNumber As Integer


            RowNumber = -1
            For j As Integer = 0 To PipeSummaryLastRowUsed
                If PipeSummaryTable(j).PipeSize = PipeSize And PipeSummaryTable(j).Material = Material Then
                    RowNumber = j
                End If
            Next

            If RowNumber = -1 Then
                PipeSummaryLastRowUsed = PipeSummaryLastRowUsed + 1

                PipeSummaryTable(PipeSummaryLastRowUsed).PipeSize = PipeSize
                PipeSummaryTable(PipeSummaryLastRowUsed).Material = Material
                RowNumber = PipeSummaryLastRowUsed

            End If

            Return RowNumber

        End Function

        ''' <summary>
        ''' Creates or overwrites the file and writes the pipe detail section. Bin columns before
        ''' the first one holding any value are left out, while later empty bins are kept. For
        ''' example, with bins 0–2, 2–4 and 4–6 and nothing in 0–2, the header runs from
        ''' 2.000-4.000.
        ''' </summary>
        Public Sub WriteData(ByVal Filename As String)

            Dim i, j As Integer
            Dim TotalLength As Double = 0.0

            'determine starting column

            Dim StartingColumn As Integer

            StartingColumn = -1

            For j = 0 To MaxColumnIndex
                For i = 0 To LastRowUsed
                    ' StartingColumn is set by the first nonzero bin found while scanning column
                    ' by column, then left unchanged.
                    If CountList(i, j).Number <> 0 And StartingColumn = -1 Then StartingColumn = j
                Next

            Next
            If StartingColumn = -1 Then StartingColumn = 0


            'open file for overwrite
            Dim myFile As System.IO.StreamWriter
            Try
                ' If the file cannot be created, the user is told here and the error goes on to
                ' cmdOk_Click, so no later writer runs.
                myFile = New IO.StreamWriter(Filename)

            Catch ex As System.IO.IOException
                MsgBox("The report file could not be created." & vbCrLf & vbCrLf & ex.Message)

                ' The user has been told, and the rethrow takes the IOException on to cmdOk_Click,
                ' which stops before the appending writers run.
                Throw
            End Try

            'output the headers to the file
            myFile.Write("Pipe Name,Pipe Size,From MH,To MH,Material")
            If MaxColumnIndex >= 0 Then
                For j = StartingColumn To MaxColumnIndex
                    myFile.Write("," & Format(CountList(0, j).StartRange, "0.000") & "-" & Format(CountList(0, j).EndRange, "0.000"))
                Next
            End If

            myFile.WriteLine("," & "Average" & ", Length, Min Depth, Max Depth")


            'output the data to the file
            For i = 0 To LastRowUsed

                myFile.Write(NameList(i).Name & "," & NameList(i).PipeSize & "," & NameList(i).FromMH & "," & NameList(i).ToMH & "," & NameList(i).Material)

                If MaxColumnIndex >= 0 Then
                    For j = StartingColumn To MaxColumnIndex

                        myFile.Write("," & CountList(i, j).Number.ToString)
                    Next
                End If
                myFile.WriteLine("," & NameList(i).DepthAverage & "," & NameList(i).Length & "," & NameList(i).MinDepth.ToStringOnePlace & "," & NameList(i).MaxDepth.ToStringOnePlace)
                ' The grand total is the sum of the Length column. A row created only through
                ' FindRowIndex has an empty length.
                TotalLength = TotalLength + NameList(i).Length.ToDouble
            Next

            'output the totals to the file
            myFile.Write(",,,,")

            For j = StartingColumn To MaxColumnIndex
                myFile.Write(",")
            Next

            myFile.Write(",Total:,")
            myFile.WriteLine(TotalLength.ToString)

            myFile.Close()

        End Sub

        ''' <summary>
        ''' Appends the size and material summary, using the same rule for the starting column. Each
        ''' row ends with the sum of its bins, which is the sampled length for that size and
        ''' material. If the file cannot be opened for append, this section is skipped without a
        ''' message.
        ''' </summary>
        Public Sub WriteSummaryData(ByVal Filename As String)

            Dim i, j As Integer

            Dim TotalLength, Length As Double
            TotalLength = 0.0

            'determine starting column

            Dim StartingColumn As Integer

            StartingColumn = -1

            If MaxColumnIndex >= 0 Then

                For j = 0 To MaxColumnIndex
                    For i = 0 To PipeSummaryLastRowUsed
                        If PipeSummaryCountList(i, j).Number <> 0 And StartingColumn = -1 Then StartingColumn = j
                    Next

                Next
            End If
            If StartingColumn = -1 Then StartingColumn = 0

            'open file for append

            Dim myFile As System.IO.StreamWriter
            Try
                myFile = New IO.StreamWriter(Filename, True)

            Catch ex As System.IO.IOException
                Exit Sub
            End Try


            ' These two line ends also finish the structure total line that WriteStructureData
            ' leaves open, so only one blank line appears between the sections.
            myFile.WriteLine("")
            myFile.WriteLine("")

            'output the headers to the file
            myFile.Write("Pipe Size,Material")
            If MaxColumnIndex >= 0 Then
                For j = StartingColumn To MaxColumnIndex
                    myFile.Write("," & Format(PipeSummaryCountList(0, j).StartRange, "0.000") & "-" & Format(PipeSummaryCountList(0, j).EndRange, "0.000"))

                Next
            End If
            myFile.Write(",Total")

            myFile.WriteLine(" ")


            'output the data to the file
            For i = 0 To PipeSummaryLastRowUsed
                Length = 0.0
                myFile.Write(PipeSummaryTable(i).PipeSize & "," & PipeSummaryTable(i).Material)

                If MaxColumnIndex >= 0 Then
                    For j = StartingColumn To MaxColumnIndex
                        myFile.Write("," & PipeSummaryCountList(i, j).Number.ToString)
                        Length = Length + PipeSummaryCountList(i, j).Number

                    Next
                End If
                myFile.Write("," & Length.ToString)

                myFile.WriteLine(" ")
                TotalLength = TotalLength + Length
            Next

            'output the totals to the file
            myFile.Write(",")

            'output the totals to the file

            If MaxColumnIndex >= 0 Then
                For j = StartingColumn To MaxColumnIndex
                    myFile.Write(",")
                Next
            End If


            myFile.WriteLine("Total:," & TotalLength.ToString)

            myFile.WriteLine(" ")

            myFile.Close()

        End Sub

        ''' <summary>
        ''' Copies the name, inner size, rim, sump, description and "Cover" property of each end
        ''' structure into a new ceStructure and adds it to ManHoles. A structure shared by several
        ''' pipes is added once per pipe and thinned out later. An InvalidCastException ends the
        ''' method quietly, keeping whatever was already added.
        ''' </summary>
        Public Sub ProcessStructure(ByVal CurrentPipe As PipeImportExportItem, ByVal MinD As Double)

            Try

                If CurrentPipe.StartStructure IsNot Nothing Then
                    Dim CurrentStructure As New ceStructure

                    CurrentStructure.Name = CurrentPipe.StartStructure.Name
                    CurrentStructure.StructureSize = CurrentPipe.StartStructure.StructureInnerDiameterOrWidth
                    CurrentStructure.RimElevation = CurrentPipe.StartStructure.RimElevation


                    CurrentStructure.SumpElevation = CurrentPipe.StartStructure.SumpElevation


                    ' Line breaks in a description would split a CSV row, so they are removed
                    ' before the text is stored.
                    CurrentStructure.Description = FilterCRLF(CurrentPipe.StartStructure.Description)

                    CurrentStructure.CoverType = CurrentPipe.StartStructure.GetUdpProperty("Cover")

                    ManHoles.Add(CurrentStructure)


                End If

                If CurrentPipe.EndStructure IsNot Nothing Then
                    Dim CurrentStructure As New ceStructure

                    CurrentStructure.Name = CurrentPipe.EndStructure.Name

                    CurrentStructure.StructureSize = CurrentPipe.EndStructure.StructureInnerDiameterOrWidth

                    CurrentStructure.RimElevation = CurrentPipe.EndStructure.RimElevation

                    CurrentStructure.SumpElevation = CurrentPipe.EndStructure.SumpElevation

                    CurrentStructure.Description = FilterCRLF(CurrentPipe.EndStructure.Description)
                    CurrentStructure.CoverType = CurrentPipe.EndStructure.GetUdpProperty("Cover")

                    ManHoles.Add(CurrentStructure)

                End If

            Catch ex As InvalidCastException

            End Try


        End Sub

        ''' <summary>
        ''' Strips carriage returns and line feeds only when the text contains a full CR LF pair:
        ''' "A" CR LF "B" becomes "AB", while a lone CR or LF is left as is.
        ''' </summary>
        Private Function FilterCRLF(ByVal inparm As String) As String

            If inparm.Contains(vbCrLf) Then
                Return inparm.Replace(vbCr, "").Replace(vbLf, "")
            Else
                Return inparm
            End If

        End Function

        ''' <summary>
        ''' Bins every collected structure by depth, within rows for each size, description and
        ''' cover type, adding one to the bin count and the structure's depth to the row total.
        ''' Counts accumulate, so each call adds every structure again.
        ''' </summary>
        Private Sub BuildStructureSummaryData()

            Dim SummaryRowIndex As Integer
            Dim ColumnIndex As Integer

            For Each currentStructure As ceStructure In ManHoles

                SummaryRowIndex = FindSummaryStructureRowIndex(currentStructure.StructureSize.ToString, currentStructure.Description, currentStructure.CoverType)
                ColumnIndex = FindStructureColumnIndex(currentStructure.Depth)
                StructureSummaryCountList(SummaryRowIndex, ColumnIndex).Number = StructureSummaryCountList(SummaryRowIndex, ColumnIndex).Number + 1
                StructureSummaryTable(SummaryRowIndex).TotalVerticalDepth = StructureSummaryTable(SummaryRowIndex).TotalVerticalDepth + currentStructure.Depth
                StructureSummaryTable(SummaryRowIndex).StructureCount = StructureSummaryTable(SummaryRowIndex).StructureCount + 1
            Next
        End Sub


        ''' <summary>
        ''' Same growth rule as FindColumnIndex, applied to the structure summary columns and their
        ''' own column count: bins one report increment wide, capped at 50 with the last bin
        ''' stretched.
        ''' </summary>
        Private Function FindStructureColumnIndex(ByVal TargetValue As Double) As Integer

            Dim ColNumber As Integer = 0
            Dim tmpEnd As Double = StructureSummaryCountList(0, 0).EndRange

            While TargetValue > tmpEnd
                ColNumber = ColNumber + 1
                If ColNumber > StructureSummaryMaxColumnIndex Then
                    If ColNumber < 50 Then
                        ReDim Preserve StructureSummaryCountList(MaxRowIndex * 2 + 1, ColNumber)
                        StructureSummaryMaxColumnIndex = ColNumber
                        For j As Integer = 0 To MaxRowIndex + 1
                            StructureSummaryCountList(j, StructureSummaryMaxColumnIndex).StartRange = tmpEnd
                            StructureSummaryCountList(j, StructureSummaryMaxColumnIndex).EndRange = tmpEnd + ReportIncrement
                            StructureSummaryCountList(j, StructureSummaryMaxColumnIndex).Number = 0
                        Next
                    Else
                        ColNumber = ColNumber - 1
                        For j As Integer = 0 To MaxRowIndex + 1
                            StructureSummaryCountList(j, StructureSummaryMaxColumnIndex).EndRange = TargetValue
                        Next
                    End If
                End If
                tmpEnd = StructureSummaryCountList(0, ColNumber).EndRange
            End While
            Return ColNumber
        End Function

        ''' <summary>
        ''' Matches on all three fields, ignoring case, and appends a zeroed row when no row
        ''' matches.
        ''' </summary>
        Private Function FindSummaryStructureRowIndex(ByVal StructureSize As String, ByVal Description As String, ByVal CoverType As String) As Integer

            Dim RowNumber As Integer = -1

            For j As Integer = 0 To StructureSummaryLastRowUsed
                If StructureSummaryTable(j).StructureSize = StructureSize And StructureSummaryTable(j).Description = Description And StructureSummaryTable(j).CoverType = CoverType Then
                    RowNumber = j
                End If
            Next

            If RowNumber = -1 Then
                StructureSummaryLastRowUsed = StructureSummaryLastRowUsed + 1
                StructureSummaryTable(StructureSummaryLastRowUsed).StructureSize = StructureSize
                StructureSummaryTable(StructureSummaryLastRowUsed).Description = Description
                StructureSummaryTable(StructureSummaryLastRowUsed).CoverType = CoverType
                StructureSummaryTable(StructureSummaryLastRowUsed).StructureCount = 0
                StructureSummaryTable(StructureSummaryLastRowUsed).TotalVerticalDepth = 0.0
                RowNumber = StructureSummaryLastRowUsed
            End If

            Return RowNumber

        End Function

        ''' <summary>
        ''' After removing duplicate structures, appends one line per structure with elevations and
        ''' depth to two decimals, then a total depth line. Rows come out in the Hashtable's
        ''' enumeration order, not in processing order.
        ''' </summary>
        Public Sub WriteStructureData(ByVal Filename As String)
            'Objective:  write out the list of structures and their structure size, rimelevation, and sump elevation as well as their calculated depth
            'remove duplicates from the structure manhole collection

            RemoveDuplicateManHole()

            Dim ManHoleTotal As Double = 0.0
            Dim myFile As System.IO.StreamWriter
            Try
                myFile = New IO.StreamWriter(Filename, True)

            Catch ex As System.IO.IOException
                Exit Sub
            End Try

            myFile.WriteLine("")
            myFile.WriteLine("Structure Name,Description, Structure Size,Rim Elevation,Sump Elevaton,Depth")


            For Each Structure1 As ceStructure In ManHoles

                Dim tempDouble As Double = Structure1.StructureSize
                ' Commas in the description become semicolons so the columns stay aligned.
                myFile.WriteLine(String.Format("{0},{1},{2},{3:0.00},{4:0.00},{5:0.00}", Structure1.Name, RemoveComma(Structure1.Description), tempDouble, Structure1.RimElevation, Structure1.SumpElevation, Structure1.Depth))
                ManHoleTotal = ManHoleTotal + Structure1.Depth
            Next
            ' "Total Depth:" lands in the Rim Elevation column and the sum in the Depth column.
            ' The line has no line end; the next section's leading WriteLine calls supply it.
            myFile.Write(String.Format(",,,Total Depth:,,{0:0.00}", ManHoleTotal))

            myFile.Close()

        End Sub

        ''' <summary>
        ''' Writes raw data of structure info and depths.  
        ''' </summary>
        Public Sub WriteStructureSummaryData(ByVal Filename As String)
            'build the structuresummary data
            BuildStructureSummaryData()


            'write the structure summary data
            'File Output
            'Structure Size, Notes, Cover Type, Total Vertical, Number of Structures
            'Eg:  15" Round   HINGED  BookPlate    15.08   3.00
            'Eg:  18" Round   HINGED  Riser ring   22.6   3

            Dim TotalStructureCount As Integer
            ' Builds the structure summary first, so WriteStructureData must already have removed
            ' duplicate structures. It appends one line per size, description and cover row with
            ' total depth and count, then a total count line.
            TotalStructureCount = 0

            'open file for append

            Dim myFile As System.IO.StreamWriter
            Try
                myFile = New IO.StreamWriter(Filename, True)

            Catch ex As System.IO.IOException
                Exit Sub
            End Try


            myFile.WriteLine("")
            myFile.WriteLine("")

            'output the headers to the file
            myFile.Write("Size,Description,Cover Type,Total Vertical,Number of Structures")

            myFile.WriteLine(" ")


            'output the data to the file
            For i = 0 To StructureSummaryLastRowUsed

                ' Description and cover type go through RemoveComma so a comma in either cannot
                ' shift the columns.
                myFile.Write(String.Join(",", StructureSummaryTable(i).StructureSize, RemoveComma(StructureSummaryTable(i).Description),
                                         RemoveComma(StructureSummaryTable(i).CoverType),
                                         StructureSummaryTable(i).TotalVerticalDepth.ToString, StructureSummaryTable(i).StructureCount.ToString))

                myFile.WriteLine(" ")
                TotalStructureCount = TotalStructureCount + StructureSummaryTable(i).StructureCount
            Next


            'output the totals to the file
            myFile.Write(",,,,")
            myFile.Write("Total:," & TotalStructureCount.ToString)

            myFile.WriteLine(" ")

            myFile.Close()

        End Sub

        Public Sub WriteStructureSummaryDataWithDepthBreakdownTable(ByVal Filename As String)
            'This Subroutine is Obsolete !!!!!! if there is a breakdown table, it is wrong

            'build the structuresummary data
            BuildStructureSummaryData()

            'write the structure summary data
            'File Output
            'Structure Size, Notes, Cover Type, Total Vertical, Number of Structures
            'Eg:  15" Round   HINGED  BookPlate    15.08   3.00          *1.0 - 2.0,  .0   1.0   1.0   1.0
            'Eg:  18" Round   HINGED  Riser ring   22.6   3             *1.0 - 2.0, 0, 0,0

            Dim TotalLength, Length As Double
            Dim TotalStructureCount As Integer
            TotalLength = 0.0
            TotalStructureCount = 0


            'determine starting column

            Dim StartingColumn As Integer

            StartingColumn = -1

            For j As Integer = 0 To StructureSummaryMaxColumnIndex
                For i As Integer = 0 To StructureSummaryLastRowUsed
                    If StructureSummaryCountList(i, j).Number <> 0 And StartingColumn = -1 Then StartingColumn = j
                Next
            Next
            If StartingColumn = -1 Then StartingColumn = 0


            'open file for append

            Dim myFile As System.IO.StreamWriter
            Try
                myFile = New IO.StreamWriter(Filename, True)

            Catch ex As System.IO.IOException
                Exit Sub
            End Try


            myFile.WriteLine("")
            myFile.WriteLine("")

            'output the headers to the file
            myFile.Write("Size,Description,Cover Type,Total Vertical,Number of Structures")

            For j As Integer = StartingColumn To StructureSummaryMaxColumnIndex
                myFile.Write("," & Format(StructureSummaryCountList(0, j).StartRange, "0.000") & "-" & Format(StructureSummaryCountList(0, j).EndRange, "0.000"))
            Next

            myFile.Write(",Total")
            myFile.WriteLine(" ")


            'output the data to the file
            For i = 0 To StructureSummaryLastRowUsed
                Length = 0.0
                myFile.Write(String.Join(",", StructureSummaryTable(i).StructureSize, RemoveComma(StructureSummaryTable(i).Description), RemoveComma(StructureSummaryTable(i).CoverType),
                                         StructureSummaryTable(i).TotalVerticalDepth.ToString, StructureSummaryTable(i).StructureCount.ToString))


                For j As Integer = StartingColumn To StructureSummaryMaxColumnIndex
                    myFile.Write("," & StructureSummaryCountList(i, j).Number.ToString)
                    Length = Length + StructureSummaryCountList(i, j).Number
                Next

                myFile.Write("," & Length.ToString)
                myFile.WriteLine(" ")
                TotalLength = TotalLength + Length
                TotalStructureCount = TotalStructureCount + StructureSummaryTable(i).StructureCount
            Next


            'output the totals to the file
            myFile.Write(",")


            'output the totals to the file

            For j As Integer = StartingColumn To StructureSummaryMaxColumnIndex + 1
                myFile.Write(",")
            Next

            myFile.Write("Total:," & TotalLength.ToString)

            myFile.WriteLine(" ")

            myFile.Close()

        End Sub

        ''' <summary>
        ''' Swaps commas for semicolons so free text fits in a single CSV field.
        ''' </summary>
        Private Function RemoveComma(ByVal invalue As String) As String
            Return invalue.Replace(",", ";")
        End Function

        ''' <summary>
        ''' Keeps one record per structure name, the one with the smallest Depth: records "MH1" at
        ''' 6.2 and then 5.8 keep 5.8. Hashtable keys compare case-sensitively, unlike the =
        ''' comparisons in the rest of this file. The collection is then cleared and refilled from
        ''' the table, so its order becomes the table's enumeration order.
        ''' </summary>
        Private Sub RemoveDuplicateManHole()

            'go through the manhole collection
            'load each item into a hashtable
            'then rebuild the manholes object
            'Only save 1 copy of each structure record in the manhole collection


            ' key = object; relevant property
            Dim SingleRecord As New Hashtable

            Dim myStructure As ceStructure
            For Each myStructure In ManHoles

                If SingleRecord.Contains(myStructure.Name) Then
                    'update existing
                    If CType(SingleRecord(myStructure.Name), ceStructure).Depth > myStructure.Depth Then
                        SingleRecord.Remove(myStructure.Name)
                        SingleRecord.Add(myStructure.Name, myStructure)
                    End If
                Else
                    'add new entry
                    SingleRecord.Add(myStructure.Name, myStructure)
                End If
            Next

            'rebuild the collection
            ManHoles.Clear()


            'add back in remaining items
            Dim HL As IDictionaryEnumerator
            HL = SingleRecord.GetEnumerator()

            While HL.MoveNext

                Dim DE As DictionaryEntry = HL.Current
                Dim ntry As ceStructure = DE.Value
                ManHoles.Add(ntry)

            End While
        End Sub

    End Class


End Class
