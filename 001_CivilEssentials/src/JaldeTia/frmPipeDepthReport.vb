' Runs a pipe depth report for pipes picked in the drawing. The form collects a pipe selection, a
' surface, a CSV path, a depth band width, a sample distance, a top or bottom reference and some
' labelling choices, and cmdOk_Click checks them before any work starts. PipeDepthReport then
' walks each selected pipe, or each group of pipes joined through null structures, in fixed
' parameter steps. At every step it measures surface elevation minus pipe elevation, and it may
' place note labels and X texts inside the transaction opened by cmdOk_Click. All results go into
' one nested PipeDepthReportDataClass instance, which totals sampled length per depth band (per
' pipe, and per size and material) and collects the end structures. Its writers must run in the
' order PipeDepthReport uses: WriteData creates or replaces the file, the others append, and
' WriteStructureData thins the structure list that WriteStructureSummaryData then summarises.
Imports CivilEssentials
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.Civil.DatabaseServices

Namespace Global.JaldeTia
''' <summary>
''' The form keeps its report accumulator in PipeDepthReportData. PipeDepthReport replaces it with a
''' new instance on every OK run. ProcessSinglePipe and all four writers work on that one instance,
''' so it must be created before the first pipe is processed.
''' </summary>
Public Class frmPipeDepthReport
    'declare module level variables
    Private PipeDepthReportData As PipeDepthReportDataClass
    ''' <summary>
    ''' Pipe picker control created with the form. frmPipeDepthReport_Load places it on TabPage2,
    ''' and cmdOk_Click reads its SelectedPipes list as the only source of pipes for the report.
    ''' </summary>
    Private WithEvents SelectPipe2 As New ceSelectPipe2()

#Region "Form Security"

    ''' <summary>
    ''' Checks the inputs in a fixed order (pipes, surface, file name, report increment, sample
    ''' distance) and returns at the first failure, leaving the dialog open. It then runs the whole
    ''' report inside one drawing transaction. Labels made through that transaction are kept only if
    ''' PipeDepthReport returns normally. On an IOException the Using block ends without Commit, so
    ''' those changes are discarded, while the Finally block still restores the status text and
    ''' buttons.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        'Declare ListOfPipeNames to hold the list of pipes that are selected from the drawing
        'ListOfpipeNames is set to nothing by default  and in the event that the first verrification proves this list to be empty or nothing the function exits

        'Declare the counter variable for the pipes list
        Dim PipeListCounter As Integer
        ' PipeCount starts at -1 and always holds the last filled index. After the loop it equals
        ' the number of pipes minus one, and -1 means nothing was picked.
        Dim PipeCount As Integer

        'Get the names of the pipes from the SelectPipe
        PipeCount = -1
        ' These arrays stay Nothing when the selection is empty, which is why the emptiness test
        ' below uses PipeCount rather than the arrays.
        Dim ListOfPipeNames() As String
        ' The handles are what the processing methods use to get the pipes back through
        ' HandleToObject. The names serve only for the pipe count and the status text.
        Dim ListOfPipeHandles() As String

        ' Copies every selected pipe in selection order. With three picked pipes the loop runs for
        ' indices 0, 1 and 2, and PipeCount ends at 2.
        For PipeListCounter = 0 To SelectPipe2.SelectedPipesCount - 1
            'increment the pipecount counter
            PipeCount = PipeCount + 1

            ' Both arrays grow by one slot on each pass and keep their old entries. Entry k in the
            ' names array and entry k in the handles array therefore always describe the same
            ' pipe.
            ReDim Preserve ListOfPipeNames(PipeCount)
            ReDim Preserve ListOfPipeHandles(PipeCount)

            'asign the name to the pipe names array
            ListOfPipeNames(PipeCount) = CType(CType(SelectPipe2.SelectedPipes.Item(PipeListCounter), Autodesk.AECC.Interop.Pipe.AeccPipe), Autodesk.AECC.Interop.Pipe.IAeccPipe).Name
            ' The double cast reads the pipe's name and handle through the IAeccPipe interface of
            ' the COM pipe object held in the selection.
            ListOfPipeHandles(PipeCount) = CType(CType(SelectPipe2.SelectedPipes.Item(PipeListCounter), Autodesk.AECC.Interop.Pipe.AeccPipe), Autodesk.AECC.Interop.Pipe.IAeccPipe).Handle
        Next

        'Verify that at least one pipe was selected
        If PipeCount = -1 Then
            ' An empty selection brings the pipe tab forward without a message box, so the user
            ' sees only the empty picker.
            TabControl1.SelectedTab = TabPage2
            TabPage2.[Select]()
            Return
        End If

        ' A selected surface is required because PipeDepthReport looks the surface up again by the
        ' exact name shown in lstSurface.
        If lstSurface.SelectedIndex = -1 Then
            TabControl1.SelectedTab = TabPage1
            TabPage1.[Select]()
            MsgBox("Please select which surface we should use to generate the depth report")
            Return
        End If

        'Verify that report file has a valid file name
        If txtFileName.Text = "" Then
            ' Only an empty string is rejected here. A path that cannot be opened shows up later,
            ' as the IOException handled in WriteData.
            MsgBox("You must supply a file name for the report that will be created")
            Return
        End If

        'verify that the Report Increment is a valid numeric value
        If ReportIncrement.Text = "" Or Not IsNumeric(ReportIncrement.Text) Then
            ' Only the numeric form of the increment is checked, and the value is not
            ' range-checked here. The text reaches PipeDepthReport's Double parameter through
            ' Visual Basic's implicit conversion.
            MsgBox("The Report Increment must be a valid numeric value")
            Return
        End If


        'verify that the Sample Distance is a valid numeric value
        If SampleDistance.Text = "" OrElse Not IsNumeric(SampleDistance.Text) OrElse CDbl(SampleDistance.Text) <= 0 Then
            ' The sample distance must be above zero because ProcessSinglePipe divides it by the
            ' pipe length to get the parameter step. A zero step would never move the sampling
            ' loop forward. OrElse makes sure CDbl only runs on text that IsNumeric has accepted.
            MsgBox("The Sample Distance must be a valid numeric value greater than zero")
            Return
        End If

        ' ProcessSinglePipe compares this string exactly with "TOP"; any other value is treated as
        ' the bottom of the pipe.
        Dim TopOrBottomOption As String
        If rbTop.Checked Then
            TopOrBottomOption = "TOP"
        Else
            TopOrBottomOption = "BOTTOM"
        End If

        'Main Body Code
        cmdOk.Enabled = False
        ' The buttons are disabled and DoEvents lets the status text paint before the long run
        ' starts. The Finally block below turns them back on whether or not the run succeeds.
        cmdCancel.Enabled = False
        cmdHelp.Enabled = False
        lblStatus.Text = "Working... please wait"
        ' DoEvents pumps pending window messages so the disabled buttons and the status text
        ' appear before the report work blocks the UI thread.
        System.Windows.Forms.Application.DoEvents()

        Dim generalNoteLabelStyleName,
            minCoverGeneralNoteLabelStyleName As String
        ' Label styles are passed by name. PipeDepthReport turns a name into an ObjectId only when
        ' the matching checkbox is ticked.
        generalNoteLabelStyleName = ComboBoxGeneralNoteLabels.Text
        minCoverGeneralNoteLabelStyleName = ComboBoxGeneralNoteLabelsMinCover.Text

        Try
        ' NoteLabel objects are opened with GetObject in CreateGeneralNoteLabel, which uses the
        ' top transaction. This transaction must therefore stay open for the whole report.
        Using trans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            Call PipeDepthReport(ListOfPipeNames,
                                 ListOfPipeHandles,
                                 txtFileName.Text,
                                 ReportIncrement.Text,
                                 TopOrBottomOption,
                                 chkOpenExcel.Checked,
                                 SampleDistance.Text,
                                 lstSurface.SelectedItem.ToString,
                                 CheckBoxPlaceAvgDepthOnPlan.Checked,
                                 generalNoteLabelStyleName,
                                 CheckBoxShowMinCoverNotMet.Checked,
                                 minCoverGeneralNoteLabelStyleName,
                                 TextBoxMinCover.Text.ToDouble,
                                 CheckBoxUseMinCoverGeneralNoteLabel.Checked,
                                 CheckBoxUseMinCoverX.Checked)
            ' Commit is reached only after all four sections of the file are written, so labels
            ' and the finished CSV go together.
            trans.Commit()
        End Using
        Catch ex As System.IO.IOException
            ' The report file could not be created, as WriteData has shown; the dialog stays open.
            Exit Sub
        Finally

        ' Finally runs on both the success path and the IOException path. The status label is
        ' cleared and the buttons come back even when the dialog stays open after a failed write.
        lblStatus.Text = ""
        System.Windows.Forms.Application.DoEvents()

        cmdOk.Enabled = True
        cmdCancel.Enabled = True
        cmdHelp.Enabled = True
        End Try
        ' Runs only on success, because the Catch block leaves the method through Exit Sub after
        ' Finally has run.
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "Report File Created - " & txtFileName.Text & vbCrLf)
        ' UseShellExecute hands the CSV path to the shell, which opens it with whatever
        ' application is registered for the file type.
        If chkOpenExcel.Checked Then Process.Start(New ProcessStartInfo(txtFileName.Text) With {.UseShellExecute = True})
        ' Close is reached only after a successful report. Validation failures and IOException
        ' paths leave the form open.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the form's defaults: the report path, the surface list, the pipe picker and both note
    ''' label style lists.
    ''' </summary>
    Private Sub frmPipeDepthReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim SurfaceIndex As Integer

        Dim CurrentDocu As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument

        ' dwgprefix is the folder of the current drawing, so the default report lands next to the
        ' drawing as pipedepth.csv.
        Dim BaseFileName = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("dwgprefix").ToString
        BaseFileName += "pipedepth.csv"

        txtFileName.Text = BaseFileName

        Dim SurfList As Autodesk.AECC.Interop.Land.AeccSurfaces
        Dim Surf As Autodesk.AECC.Interop.Land.AeccSurface

        ' Surfaces are listed by name in collection order. PipeDepthReport later fetches the
        ' chosen surface with Surfaces.Item on that same name text.
        SurfList = CType(CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AutoCAD.Interop.IAcadDocument).Database, Autodesk.AECC.Interop.Land.AeccDatabase).Surfaces
        For SurfaceIndex = 0 To SurfList.Count - 1
            Surf = SurfList.Item(SurfaceIndex)
            lstSurface.Items.Add(Surf.Name)
        Next

        'Create a Pipe Selection Preview on the Form
        lblProxy.Visible = False
        ' The picker takes the hidden lblProxy's size, position and anchor, so the label serves as
        ' a layout placeholder for it on TabPage2.
        SelectPipe2.Size = lblProxy.Size
        SelectPipe2.Location = lblProxy.Location
        SelectPipe2.TabIndex = 1
        SelectPipe2.Anchor = lblProxy.Anchor
        TabPage2.Controls.Add(SelectPipe2)

        Dim dict As Dictionary(Of String, ObjectId)

        ' Both combo boxes are filled from the same style names. The ObjectIds in the dictionary
        ' are not kept here; GetGeneralNoteLabelStyleObjId looks each id up again by name at run
        ' time.
        dict = GetGeneralNoteLabelStyles(Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument)
        For Each s In dict.Keys
            ComboBoxGeneralNoteLabels.Items.Add(s)
            ComboBoxGeneralNoteLabelsMinCover.Items.Add(s)
        Next

        ' The first style is preselected only when at least one exists. With none, both combo
        ' texts stay empty and empty style names are passed on.
        If (ComboBoxGeneralNoteLabels.Items.Count > 0) Then
            ComboBoxGeneralNoteLabels.SelectedIndex = 0
            ComboBoxGeneralNoteLabelsMinCover.SelectedIndex = 0
        End If
    End Sub

    Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'test stuff

        Dim PlineDocument As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument
        PlineDocument = ceApp.PipeCOMApp.ActiveDocument
        Dim PipeNetworks As Autodesk.AECC.Interop.Pipe.AeccPipeNetworks
        PipeNetworks = PlineDocument.PipeNetworks
        Dim PipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
        PipeNetwork = PipeNetworks.Item(0)
        Dim pipes As Autodesk.AECC.Interop.Pipe.AeccPipes
        pipes = PipeNetwork.pipes
        Dim CurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        CurrentPipe = pipes.Item(0)

        Dim pt1 = CurrentPipe.PointAtParam(0.0)
        Dim pt2 = CurrentPipe.PointAtParam(1.0)
        Dim pt3 = CurrentPipe.PointAtParam(36.0)
        Dim pt4 = CurrentPipe.PointAtParam(101.0)

    End Sub

#End Region


    ''' <summary>
    ''' Cancel only hides the form, so this form instance is not closed here.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Call Me.Hide()
    End Sub


    ''' <summary>
    ''' Turns the form's choices into one report. It resolves label style ids, creates a fresh
    ''' accumulator sized to the number of selected pipes, and processes the pipes along one of two
    ''' paths. It then writes the four CSV sections in a fixed order. An IOException from WriteData
    ''' leaves this method at once and is caught in cmdOk_Click.
    ''' </summary>
    Private Sub PipeDepthReport(ByVal ListOfPipeNames() As String,
                                ByVal ListOfPipeHandles() As String,
                                ByVal OutputFile As String,
                                ByVal ReportIncrement As Double,
                                ByVal TopOrBottomOption As String,
                                ByVal OpenExcel As Boolean,
                                ByVal SteppingIncrement As Double,
                                ByVal SurfaceName As String,
                                ByRef shouldAddPlanLabel As Boolean,
                                ByRef avgDepthLblStyleName As String,
                                ByRef shouldAddMinCoverLabel As Boolean,
                                ByRef minCoverLblStyleName As String,
                                ByRef minCover As Double,
                                ByRef placeMinCoverGeneralNote As Boolean,
                                ByRef placeMinCoverX As Boolean)

        Dim oCivilDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim generalNoteLabelStyleObjId As ObjectId = ObjectId.Null
        Dim minCoverGeneralNoteLabelStyleObjId As ObjectId = ObjectId.Null

        ' The average depth style id is looked up only when plan labels are wanted. Otherwise
        ' ObjectId.Null is passed on, and ProcessSinglePipe reads the id only under the same flag.
        If (shouldAddPlanLabel) Then
            generalNoteLabelStyleObjId = _
                GetGeneralNoteLabelStyleObjId(oCivilDoc, avgDepthLblStyleName)
        End If

        ' The min cover note style is needed only when both the min cover check and the note
        ' option are on. Marking by X alone needs no style.
        If (shouldAddMinCoverLabel And placeMinCoverGeneralNote) Then
            minCoverGeneralNoteLabelStyleObjId = _
                GetGeneralNoteLabelStyleObjId(oCivilDoc, minCoverLblStyleName)
        End If

        'Initialize the PipeDepthReportData class
        PipeDepthReportData = New PipeDepthReportDataClass(ReportIncrement, SteppingIncrement, UBound(ListOfPipeNames) + 1)

        Dim docPipes As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument
        Dim proCurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim proCurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
        Dim proCurrentSurface As Autodesk.AECC.Interop.Land.AeccSurface

        docPipes = ceApp.PipeCOMApp.ActiveDocument
        ' The surface chosen in lstSurface is fetched by name from the active civil document;
        ' every depth in the report is measured against it.
        proCurrentSurface = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.IAeccDocument).Surfaces.Item(SurfaceName)

        ' When ticked, pipes joined through null structures are sorted into runs and may be
        ' reported as one group. When not ticked, every selected pipe becomes its own item in one
        ' temporary run.
        If CheckBoxIgnoreNullStructures.Checked Then
            Me.ProcessPipesWithNullCheck(ListOfPipeNames,
                                         ListOfPipeHandles,
                                         TopOrBottomOption,
                                         SteppingIncrement,
                                         shouldAddPlanLabel,
                                         shouldAddMinCoverLabel,
                                         minCover,
                                         generalNoteLabelStyleObjId,
                                         minCoverGeneralNoteLabelStyleObjId,
                                         docPipes,
                                         proCurrentPipe,
                                         proCurrentPipeNetwork,
                                         proCurrentSurface, placeMinCoverGeneralNote, placeMinCoverX)
        Else
            Me.ProcessPipesWithoutNullCheck(ListOfPipeNames,
                                            ListOfPipeHandles,
                                            TopOrBottomOption,
                                            SteppingIncrement,
                                            shouldAddPlanLabel,
                                            shouldAddMinCoverLabel,
                                            minCover,
                                            generalNoteLabelStyleObjId,
                                            minCoverGeneralNoteLabelStyleObjId,
                                            docPipes,
                                            proCurrentPipeNetwork,
                                            proCurrentSurface, placeMinCoverGeneralNote, placeMinCoverX)
        End If

        ' WriteData goes first because it opens the file without append and so creates or replaces
        ' it. The three writers after it append to that file.
        lblStatus.Text = "Working... please wait...writing pipe details report"
        System.Windows.Forms.Application.DoEvents()
        PipeDepthReportData.WriteData(OutputFile)

        lblStatus.Text = "Working... please wait...writing structure details report"
        System.Windows.Forms.Application.DoEvents()
        ' WriteStructureData also removes repeated structures from the shared structure list.
        ' WriteStructureSummaryData, called afterwards, builds its counts from that reduced list,
        ' so swapping these two calls would change the summary.
        PipeDepthReportData.WriteStructureData(OutputFile)

        lblStatus.Text = "Working... please wait...writing pipe summary report"
        System.Windows.Forms.Application.DoEvents()
        PipeDepthReportData.WriteSummaryData(OutputFile)

        lblStatus.Text = "Working... please wait...writing structure summary report"
        System.Windows.Forms.Application.DoEvents()
        ' Structure summary rows are written last, grouped by size, description and cover type.
        PipeDepthReportData.WriteStructureSummaryData(OutputFile)


    End Sub

    'this is the original function
    Private Sub ProcessPipesWithoutNullCheck(ByVal ListOfPipeNames() As String,
                               ByVal ListOfPipeHandles() As String,
                               ByVal TopOrBottomOption As String,
                               ByVal SteppingIncrement As Double,
                               ByRef shouldAddPlanLabel As Boolean,
                               ByRef shouldAddMinCoverLabel As Boolean,
                               ByRef minCover As Double,
                               ByRef avgDepthLblStyleObjId As ObjectId,
                               ByRef minCoverLblStyleObjId As ObjectId,
                               ByVal doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument,
                               ByRef CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork,
                               ByVal CurrentSurface As Autodesk.AECC.Interop.Land.AeccSurface,
                               ByRef placeMinCoverGeneralNote As Boolean,
                               ByRef placeMinCoverX As Boolean)
        ''standard processing model... loop through the pipes and write the reort
        Dim i As Integer = 1

        ' Each handle is turned back into an AeccPipe and wrapped as a PipeRunPipe. The list is
        ' then placed in a single run named "Temp", so no connection sorting happens on this path.
        Dim pipeList As List(Of PipeRunPipe) = (From p As String In ListOfPipeHandles
                                       Select New PipeRunPipe(CType(ceApp.AeccCOMApp.ActiveDocument.HandleToObject(p), Autodesk.AECC.Interop.Pipe.AeccPipe))).ToList()

        'Call the helper function to handle this
        Dim pipeItemList As List(Of PipeImportExportItem) = PipeImportExportItem.GetSelectedPipesListAsPipeImportExportItems(New PipeRun("Temp") With {.PipeRunPipeList = pipeList})

        ' Items are processed in list order. i counts them only for the status text, set against
        ' the total number of selected pipes.
        For Each Pipe As PipeImportExportItem In pipeItemList

            Me.lblStatus.Text = "Working... please wait..." & _
                                          i.ToString & " of " & _
                                          (UBound(ListOfPipeNames) + 1).ToString & "..." & _
                                          Pipe.Name
            ' DoEvents lets the updated status label paint between pipes during the long loop.
            System.Windows.Forms.Application.DoEvents()

            'Call the helper function to process the pipe
            Call Me.ProcessSinglePipe(Pipe, CurrentSurface, SteppingIncrement,
                                      TopOrBottomOption,
                                      shouldAddPlanLabel, avgDepthLblStyleObjId,
                                      shouldAddMinCoverLabel, minCoverLblStyleObjId, minCover, placeMinCoverGeneralNote, placeMinCoverX)

            i = i + 1
        Next Pipe
    End Sub

    'This is the new function
    Private Sub ProcessPipesWithNullCheck(ByVal ListOfPipeNames() As String,
                                   ByVal ListOfPipeHandles() As String,
                                   ByVal TopOrBottomOption As String,
                                   ByVal SteppingIncrement As Double,
                                   ByRef shouldAddPlanLabel As Boolean,
                                   ByRef shouldAddMinCoverLabel As Boolean,
                                   ByRef minCover As Double,
                                   ByRef avgDepthLblStyleObjId As ObjectId,
                                   ByRef minCoverLblStyleObjId As ObjectId,
                                   ByVal doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument,
                                   ByRef CurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe,
                                   ByRef CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork,
                                   ByVal CurrentSurface As Autodesk.AECC.Interop.Land.AeccSurface,
                                   ByRef placeMinCoverGeneralNote As Boolean,
                                   ByRef placeMinCoverX As Boolean)

        ''standard processing model... loop through the pipes and write the reort
        Dim i As Integer = 1

        ' Resolves each handle to a pipe exactly as the other path does. The pipes are then
        ' grouped into runs of connected pipes before any depth work starts.
        Dim pipeList As List(Of PipeRunPipe) = (From p As String In ListOfPipeHandles
                                       Select New PipeRunPipe(CType(ceApp.AeccCOMApp.ActiveDocument.HandleToObject(p), Autodesk.AECC.Interop.Pipe.AeccPipe))).ToList()

        'sort the selected pipes collection such that connected pipes appear in the same pipe run
        Dim sortedPipeRunCollection As List(Of PipeRun) = PipeRun.SortProvidedAeccPipesIntoRuns(pipeList)

        'get the collection of pipes that were not loaded
        Dim notLoadedCollection As PipeImportExportProcessItems = PipeImportExportProcessItems.Get_Array_of_Not_Loaded_Pipes

        ' Each run is handled on its own. An exception inside a run stops the rest of that run's
        ' items, shows a message, and moves on to the next run. The report files are still written
        ' afterwards with whatever was gathered.
        For Each currentRun As PipeRun In sortedPipeRunCollection

            'get the array of pipeitems from the selected pipes list
            Dim pipeItemList As List(Of PipeImportExportItem) = PipeImportExportItem.GetSelectedPipesListAsPipeImportExportItems(currentRun)


            Dim testDictionary As New List(Of PipeRunPipe)
            ' Holds every PipeRunPipe of every item in this run. It serves as the list of pipes
            ' not yet claimed by a processed item.
            Dim dictionaryCollection As New List(Of PipeRunPipe)

            For Each Pipe As PipeImportExportItem In pipeItemList
                dictionaryCollection.AddRange(Pipe.ExportPipeGroup)
                testDictionary.AddRange(Pipe.ExportPipeGroup)
            Next

            'iterate through the array and process the pipe if it hasn't been processed yet
            Try
                For Each Pipe As PipeImportExportItem In pipeItemList
                    ' An item is processed only while its first pipe is still in
                    ' dictionaryCollection. GetConnectedPipes is given that list along with the
                    ' not-loaded pipes. Later items whose first pipe is no longer in the list are
                    ' skipped.
                    If dictionaryCollection.Contains(Pipe.ExportPipeGroup(0)) Then
                        'this pipe hasn't been processed
                        Pipe.GetConnectedPipes(dictionaryCollection, True, notLoadedCollection)

                        ' i advances only for processed items. When items are merged into groups,
                        ' the count shown can end below the number of selected pipes.
                        Me.lblStatus.Text = "Working... please wait..." &
                                  i.ToString & " of " &
                                  (UBound(ListOfPipeNames) + 1).ToString & "..." &
                                  Pipe.Name
                        System.Windows.Forms.Application.DoEvents()

                        'Call the helper function to process the pipe
                        Call Me.ProcessSinglePipe(Pipe, CurrentSurface, SteppingIncrement,
                                                TopOrBottomOption,
                                                shouldAddPlanLabel, avgDepthLblStyleObjId,
                                                shouldAddMinCoverLabel, minCoverLblStyleObjId, minCover, placeMinCoverGeneralNote, placeMinCoverX)
                        ' The counter moves only inside the If block, so skipped items do not
                        ' advance the "i of N" status.
                        i = i + 1
                    End If
                Next

            Catch ex As Exception

                ' Known failures are recognised by the exact text of the exception message and
                ' turned into specific messages about pipes joined by a null structure. Any other
                ' exception gets the generic message.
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
    ''' Samples one report item, meaning one pipe or a group of joined pipes, and records everything
    ''' about it. It writes the header row, adds one depth sample per step to the band tables, and
    ''' may place min cover notes and X marks. It then stores the average, min and max depth, may
    ''' add an average depth plan label, and queues the end structures.
    ''' </summary>
    Private Sub ProcessSinglePipe(ByVal CurrentPipe As PipeImportExportItem,
                                  ByVal CurrentSurface As Autodesk.AECC.Interop.Land.AeccSurface,
                                  ByVal SteppingIncrement As Double,
                                  ByVal TopOrBottom As String,
                                  ByRef shouldAddPlanLabel As Boolean,
                                  ByRef genNoteLblStyleObjId As ObjectId,
                                  ByRef shouldAddMinCoverLabel As Boolean,
                                  ByRef genNoteLbelStyleMinCoverObjId As ObjectId,
                                  ByRef minCover As Double,
                                  ByVal placeMinCoverGeneralNote As Boolean,
                                  ByVal placeMinCoverX As Boolean)
        ''helper function to process a pipe
        ''currentpipe = pipe to write
        ''currentsurface = surface to use to generate the report
        ''steppingincrement = stepping increment of points along the pipe to describe
        ''toporbottom option

        Dim currentLocalPoint As Autodesk.AutoCAD.Geometry.Point3d

        ' This is a step in pipe parameter, not in distance. ProcessSinglePipe gets it by dividing
        ' the sample distance by the pipe's 3D length.
        Dim SteppingDistance As Double 'here is the stepping distance as a percentage
        Dim CurrentPipeElevation As Double
        Dim CurrentSurfaceElevation As Double
        ' TotalDepth and TotalCount add up across all pipes in the group, so the average covers
        ' the whole group.
        Dim TotalDepth As Double = 0
        Dim TotalCount As Integer = 0
        Dim CurrentStation As Double = 0
        Dim Depth As Double
        Dim PipeOffset As Double

        'minimum and maximum depth found along the pipe
        Dim CurrentMaxDepth As Double
        Dim CurrentMinDepth As Double

        'Setup the offset of the pipe
        If TopOrBottom = "TOP" Then
            ' TOP measures cover to the outside top of the pipe. For example, outer width 0.6
            ' gives an offset of +0.3, so a sample Z of 98.0 becomes 98.3, and a surface at 100.0
            ' gives a depth of 1.7.
            PipeOffset = CurrentPipe.OuterDiameterOrWidth / 2
        Else
            ' BOTTOM measures to the inside bottom. For example, inner width 0.5 gives an offset
            ' of -0.25, so Z 98.0 becomes 97.75, and the same surface at 100.0 gives a depth of
            ' 2.25.
            PipeOffset = -1 * (CurrentPipe.InnerDiameterOrWidth / 2)
        End If

        'get name of first and last structure
        Dim firstStr As String = ""
        Dim lastStr As String = ""
        ' If reading either structure raises an InvalidCastException, both names are blanked, even
        ' one that was already read.
        Try
            If Not CurrentPipe.StartStructure Is Nothing Then
                firstStr = CurrentPipe.StartStructure.Name
            End If
            If Not CurrentPipe.EndStructure Is Nothing Then
                lastStr = CurrentPipe.EndStructure.Name
            End If
        Catch ex As InvalidCastException
            firstStr = ""
            lastStr = ""
        End Try

        'Add the Pipe Header data to the report
        PipeDepthReportData.AddPipeData(CurrentPipe.Name,
                                            CStr(CurrentPipe.InnerDiameterOrWidth),
                                            firstStr,
                                            lastStr,
                                            Me.GetPipePartDataMaterial(CurrentPipe.ExportPipeGroup(0).pipeAeccObj),
                                            CStr(CurrentPipe.Length3D))


        'Loop through the points on the pipe, and add the data to the report
        CurrentMinDepth = 9999999.0
        CurrentMaxDepth = 0.0
        ' Every pipe in the group is sampled in turn, and all samples are reported under the
        ' item's name.
        For Each CurrentNetworkPipe As PipeRunPipe In CurrentPipe.ExportPipeGroup

            ' Example: with a 3D length of 40 and a sample distance of 10, the step is 0.25. The
            ' stations are then 0, 0.25, 0.5 and 0.75, and the loop stops at 1.0, giving four
            ' samples.
            SteppingDistance = SteppingIncrement / CurrentNetworkPipe.pipeAeccObj.Length3D
            ' The station restarts at 0 for each pipe in the group. The totals and the min and max
            ' values keep running across the group.
            CurrentStation = 0
            Dim pt(2) As Double
            ' The .NET Pipe is used for GetPointAtParam and for the outer width given to the X
            ' marks.
            Dim netPipe As Autodesk.Civil.DatabaseServices.Pipe = CurrentNetworkPipe.pipeAeccObj.GetNETPipe()
            Do While CurrentStation < 1
                'Get first point
                currentLocalPoint = netPipe.GetPointAtParam(CurrentStation)

                ' The sampled point's Z is shifted by PipeOffset to the chosen top or bottom of
                ' the pipe.
                CurrentPipeElevation = currentLocalPoint.Z + PipeOffset

                Try
                    ' Where the surface lookup throws, usually because the XY point is not over
                    ' the surface, the value -99999 marks the sample as missing.
                    CurrentSurfaceElevation = CurrentSurface.FindElevationAtXY(currentLocalPoint.X, currentLocalPoint.Y)
                Catch ex As Exception
                    CurrentSurfaceElevation = -99999
                End Try

                ' The -90000 threshold separates the missing marker from real elevations. Samples
                ' without a surface elevation add nothing to the totals, bands, labels or min and
                ' max.
                If CurrentSurfaceElevation > -90000 Then
                    ' A positive depth means the surface is above the chosen pipe reference; a
                    ' negative one means the pipe sticks out above it.
                    Depth = CurrentSurfaceElevation - CurrentPipeElevation
                    If Depth > 50 Then
                        Depth = Depth
                    End If

                    'Determine the location of the surface point
                    pt(0) = currentLocalPoint.X
                    pt(1) = currentLocalPoint.Y + 10
                    pt(2) = currentLocalPoint.Z

                    TotalDepth = TotalDepth + Depth
                    ' AddData, called next, adds one sample distance to this depth's band for the
                    ' pipe and for its size and material row. In the 40-long example, the four
                    ' samples add up to 40 units of length.
                    TotalCount = TotalCount + 1

                    'add the data to the report
                    PipeDepthReportData.AddData(CurrentPipe.Name,
                                                CStr(CurrentPipe.InnerDiameterOrWidth),
                                                Me.GetPipePartDataMaterial(CurrentPipe.ExportPipeGroup(0).pipeAeccObj),
                                                Depth)

                    'Add less than minimum cover label here
                    If shouldAddMinCoverLabel Then
                        ' The comparison is strict, so a depth exactly equal to minCover gets no
                        ' min cover marks.
                        If (Depth < minCover) Then
                            ' Example: a depth of 1.7 against a min cover of 1.8 gives the label
                            ' text "1.700".
                            Dim lblString = Format(Depth, "0.000")

                            If placeMinCoverGeneralNote Then
                                ' The note is placed at the sample point itself. A long shallow
                                ' stretch therefore gets one note per sample step.
                                CreateGeneralNoteLabel(genNoteLbelStyleMinCoverObjId,
                                    lblString,
                                    New Point3d(currentLocalPoint.X, currentLocalPoint.Y, currentLocalPoint.Z))
                            End If

                            If placeMinCoverX = True Then

                                Dim UIO As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                                ' Reads the current UCS so the X mark can follow its rotation.
                                Dim pcs As CoordinateSystem3d = UIO.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d


                                'account for situation where user may have moved UCS
                                netPipe.GetSecondDerivative(CurrentStation)
                                ' Angle from the world X axis to the UCS X axis, measured around
                                ' world Z. A UCS turned 30 degrees gives π/6.
                                Dim Ang = Vector3d.XAxis.GetAngleTo(pcs.Xaxis, Vector3d.ZAxis)

                                ' The X is sized from the pipe's outer width and turned to match
                                ' the UCS.
                                CreateXText(New Point3d(currentLocalPoint.X, currentLocalPoint.Y, currentLocalPoint.Z), netPipe.OuterDiameterOrWidth, Ang)
                            End If
                        End If
                    End If

                    ' Min starts at 9999999 and max at 0. A negative depth therefore never raises
                    ' the max, and a pipe with no sample on the surface reports 0 for both after
                    ' the loop.
                    If Depth < CurrentMinDepth Then CurrentMinDepth = Depth
                    If Depth > CurrentMaxDepth Then CurrentMaxDepth = Depth
                Else
                    TotalCount = TotalCount
                End If

                ' Adding the fixed step moves the sample along the pipe. The loop ends once the
                ' station reaches or passes 1.
                CurrentStation = CurrentStation + SteppingDistance
            Loop
        Next

        ' The average stays an empty string when no sample found the surface. Otherwise it is
        ' written with three decimals.
        Dim avgPipeDepth As String = ""
        If TotalCount > 0 Then
            avgPipeDepth = Format(TotalDepth / TotalCount, "0.000")
        Else
            ' With no samples, the minimum is set to 0 so the starting value of 9999999 is not
            ' reported.
            CurrentMinDepth = 0.0
        End If

        ' Stores the average, min and max depth on the item's row by name. The CSV writer reads
        ' them from there.
        PipeDepthReportData.UpdatePipeStatistics(CurrentPipe.Name,
                                                 avgPipeDepth,
                                                 CurrentMinDepth, CurrentMaxDepth)

        ' The average depth label needs at least one sample. It is placed at parameter 0.5 on the
        ' first pipe of the group.
        If (shouldAddPlanLabel) And TotalCount > 0 Then
            CreateGeneralNoteLabel(CurrentPipe, genNoteLblStyleObjId, 0.5, avgPipeDepth)
        End If

        ' Queues the item's start and end structures for the structure sections. Copies added by
        ' neighbouring pipes are thinned later in WriteStructureData.
        PipeDepthReportData.ProcessStructure(CurrentPipe,
                                             TotalDepth / TotalCount)
    End Sub

    ''' <summary>
    ''' Places an average depth label on the first pipe of an item, at the given pipe parameter (0.5
    ''' when called from ProcessSinglePipe).
    ''' </summary>
    Private Shared Sub CreateGeneralNoteLabel(ByVal CurrentPipe As PipeImportExportItem,
                                              ByVal genNoteLblStyleObjId As ObjectId,
                                              ByVal lblLocationParam As Double,
                                              ByVal lblOverride As String)

        Dim labelPt As Point3d = CurrentPipe.FirstPipe.pipeAeccObj.GetNETPipe().
            GetPointAtParam(lblLocationParam)

        CreateGeneralNoteLabel(genNoteLblStyleObjId, lblOverride, labelPt)
    End Sub

    ''' <summary>
    ''' Creates a general note label with the given style at a drawing point and replaces its text
    ''' with lblOverride.
    ''' </summary>
    Private Shared Sub CreateGeneralNoteLabel(ByVal genNoteLblStyleObjId As ObjectId,
                                              ByVal lblOverride As String,
                                              ByVal lblPt As Point3d)

        Dim genNoteLabelId As ObjectId
        ' NoteLabel.Create receives ObjectId.Null for the marker style, so only the label style id
        ' is supplied.
        genNoteLabelId = NoteLabel.Create(lblPt,
                                          genNoteLblStyleObjId,
                                          ObjectId.Null)

        Dim genNoteLbl As NoteLabel
        ' GetObject opens the new label through the top transaction, so this method must be called
        ' while cmdOk_Click's transaction is open.
        genNoteLbl = genNoteLabelId.GetObject(OpenMode.ForWrite)
        Dim genNoteIds As ObjectIdCollection
        genNoteIds = genNoteLbl.GetTextComponentIds()
        ' Only the first text component is overridden. A style with no text components keeps the
        ' label as created.
        If genNoteIds.Count > 0 Then
            genNoteLbl.SetTextComponentOverride(genNoteIds.Item(0), lblOverride)
        End If
    End Sub

    ''' <summary>
    ''' Adds a single "X" text at a point to flag too little cover. The text is sized from the pipe
    ''' width and rotated by the given angle.
    ''' </summary>
    Private Shared Sub CreateXText(ByVal lblPt As Point3d, ByVal pipeDiameterOrWidth As Double, ByVal pipeRotation As Double)
        Dim db = HostApplicationServices.WorkingDatabase
        ' The text goes into the database through the CompBldrCurSpace builder, between its Start
        ' and Commit calls.
        Using CompBuilder As New CompBldrCurSpace(db)
            'define component builder
            CompBuilder.Start()

            Dim Text As DBText = New DBText()
            Text.Position = lblPt
            Text.Rotation = pipeRotation
            ' Example: a pipe width of 0.6 gives a text height of 0.75.
            Text.Height = pipeDiameterOrWidth * 1.25
            ' With MiddleCenter justification the AlignmentPoint becomes the anchor. Setting it to
            ' the same point as Position centres the X on the sample.
            Text.Justify = AttachmentPoint.MiddleCenter
            Text.AlignmentPoint = lblPt
            Text.TextString = "X"

            CompBuilder.AddToDb(Text)


            'save database
            CompBuilder.Commit()
        End Using
    End Sub

    'function to get the material data from a partdata attachment
    Private Function GetPipePartDataMaterial(ByVal currentpipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As String
        ' Returns the Tag of the first part data record whose name, in any letter case, is
        ' MATERIAL or MAT. It returns an empty string if no record matches.
        Dim pdcount As Integer
        Dim pdName As String

        For pdcount = 0 To currentpipe.PartDataRecord.Count - 1
            pdName = currentpipe.PartDataRecord.Item(pdcount).Name
            ' Names are upper-cased before comparing, so "Material" and "mat" both match.
            If pdName.ToUpper = "MATERIAL" Or pdName.ToUpper = "MAT" Then
                GetPipePartDataMaterial = currentpipe.PartDataRecord.Item(pdcount).Tag.ToString
                Exit Function
            End If
        Next pdcount
        ' Reached only when no record matched. The empty material still becomes part of the pipe
        ' summary key.
        GetPipePartDataMaterial = ""
    End Function


    Private Sub debugline(ByVal startpt() As Double, ByVal endpt() As Double)
        Dim debugpl(5) As Double
        debugpl(0) = startpt(0) : debugpl(1) = startpt(1) : debugpl(2) = startpt(2)
        debugpl(3) = endpt(0) : debugpl(4) = endpt(1) : debugpl(5) = endpt(2)
        CType(CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AutoCAD.Interop.IAcadDocument).Database, Autodesk.AECC.Interop.Land.IAeccDatabase).ModelSpace.Add3DPoly(debugpl)
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim SaveDialog As New SaveFileDialog()

        SaveDialog.Filter = "Pipe Export CSV File(*.csv)|*.csv"
        SaveDialog.Title = "Please specify your export file:"
        SaveDialog.DefaultExt = ".csv"

        ' The path changes only when the user confirms. Cancelling keeps the current file name.
        If SaveDialog.ShowDialog() = DialogResult.OK Then
            txtFileName.Text = SaveDialog.FileName
        End If

        ' The dialog is released whichever way it was closed.
        SaveDialog.Dispose()
        SaveDialog = Nothing
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim dwg As Database = ceDatabase.GetCurDwg
        Try
            Dim HelpLoc As String
            ' FindFile searches for the help file on the host's search path. If it raises an
            ' AutoCAD runtime exception, the Catch ends the click without showing help.
            HelpLoc = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", dwg, FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, HelpLoc, "pipe-depth.htm")
        Catch es As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' The average depth style list is usable only while plan labels are requested.
    ''' </summary>
    Private Sub CheckBoxPlaceAvgDepthOnPlan_CheckedChanged(ByVal sender As System.Object,
                                                           ByVal e As System.EventArgs) _
            Handles CheckBoxPlaceAvgDepthOnPlan.CheckedChanged

        Me.ComboBoxGeneralNoteLabels.Enabled =
            CheckBoxPlaceAvgDepthOnPlan.Checked
    End Sub

    ''' <summary>
    ''' The min cover value, its note style and both marking options are usable only while the min
    ''' cover check is on.
    ''' </summary>
    Private Sub CheckBoxShowMinCoverNotMet_CheckedChanged(ByVal sender As System.Object,
                                                          ByVal e As System.EventArgs) _
            Handles CheckBoxShowMinCoverNotMet.CheckedChanged

        Me.TextBoxMinCover.Enabled =
            CheckBoxShowMinCoverNotMet.Checked
        Me.ComboBoxGeneralNoteLabelsMinCover.Enabled =
            CheckBoxShowMinCoverNotMet.Checked

        Me.CheckBoxUseMinCoverX.Enabled =
            CheckBoxShowMinCoverNotMet.Checked
        Me.CheckBoxUseMinCoverGeneralNoteLabel.Enabled =
            CheckBoxShowMinCoverNotMet.Checked
    End Sub

#Region "Pipe Depth Report Data Class"

    ''' <summary>
    ''' Accumulator for one report run. Its count tables have one row per pipe, or per size and
    ''' material pair, and share one set of depth band columns. Each band is ReportIncrement wide
    ''' and starts at 0. Every depth sample adds SamplingDistance to its band cell, so the cells
    ''' hold approximate pipe length per depth range. It also collects structures and turns
    ''' everything into CSV sections.
    ''' </summary>
    Private Class PipeDepthReportDataClass

#Region "Data Structures and Variables"
        'define data structures

        Private Structure PipeListStructure
            Dim Name As String
            Dim PipeSize As String
            Dim FromMH As String
            Dim ToMH As String
            Dim Length As String
            Dim Material As String
            ''' <summary>
            ''' Kept as preformatted text so that an empty value can stand for a pipe with no
            ''' samples on the surface.
            ''' </summary>
            Dim DepthAverage As String
            Dim MinDepth As Double
            Dim MaxDepth As Double
        End Structure

        ''' <summary>
        ''' One row per distinct pair of pipe size text and material text.
        ''' </summary>
        Private Structure PipeSummaryTableStructure
            Dim PipeSize As String
            Dim Material As String
        End Structure

        ''' <summary>
        ''' One row per distinct size, description and cover type. The row holds the depth total and
        ''' structure count used in the structure summary.
        ''' </summary>
        Private Structure StructureSummaryTableStructure
            Dim StructureSize As String
            Dim Description As String
            Dim CoverType As String
            Dim TotalVerticalDepth As Double
            Dim StructureCount As Integer
        End Structure

        ''' <summary>
        ''' A depth band covering values above StartRange up to and including EndRange. Number holds
        ''' summed sample length in the pipe tables and a structure count in the structure table.
        ''' </summary>
        Private Structure ResultListStructure
            Dim StartRange As Double
            Dim EndRange As Double
            Dim Number As Double
        End Structure

        'declare module level variables
        Private NameList() As PipeListStructure
        ''' <summary>
        ''' Rows match NameList rows and columns are depth bands. FindColumnIndex always resizes
        ''' this table together with PipeSummaryCountList, so MaxColumnIndex applies to both.
        ''' </summary>
        Private CountList(,) As ResultListStructure
        ''' <summary>
        ''' Index of the last filled NameList row; -1 means no pipes yet.
        ''' </summary>
        Private LastRowUsed As Integer
        ''' <summary>
        ''' Starts at 0 because column 0 exists from construction. It can grow to at most 49.
        ''' </summary>
        Private MaxColumnIndex As Integer
        Private PipeSummaryTable() As PipeSummaryTableStructure
        Private PipeSummaryCountList(,) As ResultListStructure
        ''' <summary>
        ''' Index of the last filled pipe summary row; -1 means empty.
        ''' </summary>
        Private PipeSummaryLastRowUsed As Integer
        Private PipeSummaryMaxColumnIndex As Integer
        Private StructureSummaryTable() As StructureSummaryTableStructure
        ''' <summary>
        ''' Band columns for the structure summary. FindStructureColumnIndex grows them separately
        ''' from the pipe tables, tracked by StructureSummaryMaxColumnIndex.
        ''' </summary>
        Private StructureSummaryCountList(,) As ResultListStructure
        Private StructureSummaryLastRowUsed As Integer
        Private StructureSummaryMaxColumnIndex As Integer
        ''' <summary>
        ''' Last valid row index of the pipe tables, one less than the number of selected pipes.
        ''' </summary>
        Private MaxRowIndex As Integer
        Private ReportIncrement As Double
        Private SamplingDistance As Double
        ''' <summary>
        ''' Structures gathered from each item's start and end. A structure shared by two pipes
        ''' appears twice until RemoveDuplicateManHole runs.
        ''' </summary>
        Private ManHoles As Collection

#End Region

#Region "Initialization Code"


        'Initialize - set the report increment
        Public Sub New(ByVal MyReportIncrement As Double,
                       ByVal SampleDistance As Double,
                       ByVal MaxNumberPipes As Integer)

            ' Sets up the tables for a known number of pipes, with only the first depth band
            ' present.
            ReportIncrement = MyReportIncrement
            SamplingDistance = SampleDistance
            'Set last row used to 1 - 1
            LastRowUsed = -1
            MaxColumnIndex = 0

            PipeSummaryLastRowUsed = -1
            PipeSummaryMaxColumnIndex = -1

            'Set the maxrowindex
            MaxRowIndex = MaxNumberPipes - 1

            'redim the result list array
            ReDim NameList(MaxRowIndex)
            ' Example: three pipes give MaxRowIndex 2, so NameList and the pipe summary have 3
            ' rows and the structure tables have 6.
            ReDim CountList(MaxRowIndex, 0)

            'Redim the pipe summary table
            ReDim PipeSummaryTable(MaxRowIndex)
            ReDim PipeSummaryCountList(MaxRowIndex, 0)

            ' The structure tables get twice the pipe row count because each item can add a start
            ' and an end structure.
            ReDim StructureSummaryTable(MaxRowIndex * 2 + 1)
            ReDim StructureSummaryCountList(MaxRowIndex * 2 + 1, 0)
            StructureSummaryLastRowUsed = -1

            Dim RowN As Integer

            'set the count lists ranges
            For RowN = 0 To MaxRowIndex
                ' Every row starts with band 0 covering 0 up to ReportIncrement and an empty
                ' total. FindColumnIndex reads the band edges from row 0.
                CountList(RowN, 0).StartRange = 0
                CountList(RowN, 0).EndRange = ReportIncrement
                CountList(RowN, 0).Number = 0

                PipeSummaryCountList(RowN, 0).StartRange = 0
                PipeSummaryCountList(RowN, 0).EndRange = ReportIncrement
                PipeSummaryCountList(RowN, 0).Number = 0
            Next

            ' The structure band column starts the same way for all of its rows.
            For RowN = 0 To MaxRowIndex * 2 + 1
                StructureSummaryCountList(RowN, 0).StartRange = 0
                StructureSummaryCountList(RowN, 0).EndRange = ReportIncrement
                StructureSummaryCountList(RowN, 0).Number = 0
            Next

            'Create the structure collection
            ManHoles = New Collection

        End Sub

#End Region

#Region "Data Population Code"
        ''' <summary>
        ''' Adds a pipe's header row unless a row with the same name already exists. It also makes
        ''' sure a pipe summary row exists for its size and material. Later rows with a repeated
        ''' name keep the first row's size, ends and length.
        ''' </summary>
        Public Sub AddPipeData(ByVal Name As String,
                               ByVal PipeSize As String,
                               ByVal FromMH As String,
                               ByVal ToMH As String,
                               ByVal Material As String,
                               ByVal Length As String)

            'Add a new row with the appropriate name to the pipes listing...this gives us a pointer to the row index for the count list
            Dim RowIndex As Integer
            Dim RowN As Integer = -1
            For RowIndex = 0 To LastRowUsed
                ' Names must match exactly. When several rows match, the last one wins.
                If (NameList(RowIndex).Name = Name) Then
                    RowN = RowIndex
                End If
            Next

            ' A new name takes the next free row. The row count was sized to the number of
            ' selected pipes, which bounds LastRowUsed.
            If (RowN = -1) Then
                LastRowUsed = LastRowUsed + 1
                NameList(LastRowUsed).Name = Name
                NameList(LastRowUsed).PipeSize = PipeSize
                NameList(LastRowUsed).Material = Material
                NameList(LastRowUsed).FromMH = FromMH
                NameList(LastRowUsed).ToMH = ToMH
                NameList(LastRowUsed).Length = Length

                RowN = LastRowUsed
            End If

            'SUMMARY TABLE CODE FOR THE PIPES
            ' Pipes will be listed by schedule name, and pipe size and material.
            ' I do not want to create a new table each time we add a pipe, rather I want to add a count to the table
            ' of the pipe or increment the counter if the pipe has already been added
            RowN = -1
            'loop through the listing of rows to see if there is already an entry in there for the material that we are currently looking for
            For RowIndex = 0 To PipeSummaryLastRowUsed
                ' The summary row is found by size text and material text together, so the same
                ' size in two materials gives two rows.
                If PipeSummaryTable(RowIndex).PipeSize = PipeSize And PipeSummaryTable(RowIndex).Material = Material Then
                    'this row already has the name in there
                    RowN = RowIndex
                End If
            Next

            'the pipe summary table does not already have an entry for the pipe row so add one
            If RowN = -1 Then
                PipeSummaryLastRowUsed = PipeSummaryLastRowUsed + 1
                'Summary the summary row in the table with this name
                PipeSummaryTable(PipeSummaryLastRowUsed).PipeSize = PipeSize
                PipeSummaryTable(PipeSummaryLastRowUsed).Material = Material

                'populate the variable with the value of the last row used.
                RowN = PipeSummaryLastRowUsed
            End If
        End Sub

        ''' <summary>
        ''' Writes the average, min and max depth onto the row whose name matches. A name with no
        ''' row is ignored.
        ''' </summary>
        Public Sub UpdatePipeStatistics(ByVal Name As String,
                                        ByVal DepthAverage As String,
                                        ByVal MinimumDepth As Double,
                                        ByVal MaximumDepth As Double)

            Dim RowIndex As Integer
            Dim RowN As Integer = -1
            For RowIndex = 0 To LastRowUsed
                If (NameList(RowIndex).Name = Name) Then
                    RowN = RowIndex
                End If
            Next

            If (RowN <> -1) Then
                NameList(RowN).DepthAverage = DepthAverage
                NameList(RowN).MinDepth = MinimumDepth
                NameList(RowN).MaxDepth = MaximumDepth
            End If

        End Sub


        ''' <summary>
        ''' Records one depth sample. Example: with SamplingDistance 10 and a depth of 2.4 in band 1
        ''' (increment 1.5), the pipe row and its size and material row each gain 10 in column 1.
        ''' </summary>
        Public Sub AddData(ByVal Name As String,
                           ByVal PipeSize As String,
                           ByVal Material As String,
                           ByVal Depth As Double)

            Dim ColumnIndex, RowIndex As Integer
            Dim RowN As Integer

            ' The band is found first because it may add a column to both tables before the cells
            ' are updated.
            ColumnIndex = FindColumnIndex(Depth)

            'get the current row index
            RowN = FindRowIndex(Name)

            'Add the length of the stepping increment
            CountList(RowN, ColumnIndex).Number = CountList(RowN, ColumnIndex).Number + SamplingDistance

            'Add to summary table...get the Row index of the pipe size and material row
            RowIndex = FindSummaryRowIndex(PipeSize, Material)

            'Make the change
            PipeSummaryCountList(RowIndex, ColumnIndex).Number = PipeSummaryCountList(RowIndex, ColumnIndex).Number + SamplingDistance
        End Sub

        'Function to find the column index of a given value...will redim the array as needed
        Private Function FindColumnIndex(ByVal TargetValue As Double) As Integer
            ' Walks band by band until the depth is no larger than the band's upper edge, adding
            ' columns as needed. Example with increment 1.5 and depth 3.2: band 0 ends at 1.5,
            ' band 1 (1.5 to 3.0) is added, band 2 (3.0 to 4.5) is added, and the result is column
            ' 2. A depth of exactly 1.5, or any negative depth, stays in column 0.
            Dim ColumnIndex As Integer = 0
            Dim RowIndex As Integer
            Dim Buffer As Double

            ' Band edges are read from row 0. All rows get the same edges, so any row would give
            ' the same answer.
            Buffer = CountList(0, 0).EndRange
            Do While TargetValue > Buffer
                ColumnIndex = ColumnIndex + 1

                'test to see if we need to redim
                If ColumnIndex > MaxColumnIndex Then 'redim
                    ' The tables grow to at most 50 columns, numbered 0 to 49.
                    If ColumnIndex < 50 Then
                        ' Both tables are resized in one ReDim so their column counts never
                        ' differ.
                        ReDim Preserve CountList(MaxRowIndex, ColumnIndex), PipeSummaryCountList(MaxRowIndex, ColumnIndex)
                        MaxColumnIndex = ColumnIndex 'update the maxcolumnIndex to the value we just set

                        'populate the elements in the new column and summary column
                        For RowIndex = 0 To MaxRowIndex
                            CountList(RowIndex, MaxColumnIndex).StartRange = Buffer
                            CountList(RowIndex, MaxColumnIndex).EndRange = Buffer + ReportIncrement
                            CountList(RowIndex, MaxColumnIndex).Number = 0

                            PipeSummaryCountList(RowIndex, MaxColumnIndex).StartRange = Buffer
                            PipeSummaryCountList(RowIndex, MaxColumnIndex).EndRange = Buffer + ReportIncrement
                            PipeSummaryCountList(RowIndex, MaxColumnIndex).Number = 0
                        Next
                    Else
                        'populate the last location with the target value
                        ColumnIndex = ColumnIndex - 1
                        ' Past column 49 the last band is stretched to end at the new value.
                        ' Example with increment 1: a depth of 63.4 ends in column 49, whose band
                        ' becomes 48 to 63.4 in every row.
                        CountList(MaxRowIndex, ColumnIndex).EndRange = TargetValue
                        PipeSummaryCountList(MaxRowIndex, ColumnIndex).EndRange = TargetValue
                        'update the max column index date
                        For RowIndex = 0 To MaxRowIndex
                            CountList(RowIndex, MaxColumnIndex).EndRange = TargetValue
                            PipeSummaryCountList(RowIndex, MaxColumnIndex).EndRange = TargetValue
                        Next
                    End If


                End If

                ' Takes the upper edge of the band just reached for the next comparison, so the
                ' loop ends once the depth fits.
                Buffer = CountList(0, ColumnIndex).EndRange
            Loop
            FindColumnIndex = ColumnIndex
        End Function

        'Function to look up the row for a given pipe name.  If the  pipes is not found, a new line is added to the grid
        Private Function FindRowIndex(ByVal TargetName As String) As Integer
            ' Returns the pipe's row, adding a row with empty header fields if the name is new. In
            ' the normal flow AddPipeData has already added the row.
            Dim RowIndex As Integer
            Dim RowN As Integer = -1

            'find the last row indexed for this name
            For RowIndex = 0 To LastRowUsed
                If NameList(RowIndex).Name = TargetName Then RowN = RowIndex
            Next
            'if RowN = -1  then we need to add a row for this name
            If RowN = -1 Then
                ' A row added here has blank size, end and length fields. Its material text is not
                ' set here.
                LastRowUsed = LastRowUsed + 1
                NameList(LastRowUsed).Name = TargetName
                NameList(LastRowUsed).PipeSize = ""
                NameList(LastRowUsed).FromMH = ""
                NameList(LastRowUsed).ToMH = ""
                NameList(LastRowUsed).Length = ""

                RowN = LastRowUsed
            End If
            FindRowIndex = RowN
        End Function
        ''' <summary>
        ''' Returns the summary row for a size and material pair, adding it if missing. It uses the
        ''' same pair matching as AddPipeData.
        ''' </summary>
        Private Function FindSummaryRowIndex(ByVal PipeSize As String,
                                             ByVal Material As String) As Integer
            Dim RowIndex As Integer
            Dim RowN As Integer = -1

            'find the last row indexed for this name
            For RowIndex = 0 To PipeSummaryLastRowUsed
                If PipeSummaryTable(RowIndex).PipeSize = PipeSize And _
                    PipeSummaryTable(RowIndex).Material = Material Then
                    RowN = RowIndex
                End If
            Next
            'if RowN = -1  then we need to add a row for this name
            If RowN = -1 Then
                ' The pipe summary table has one row per pipe, which is enough because each pipe
                ' adds at most one new pair.
                PipeSummaryLastRowUsed = PipeSummaryLastRowUsed + 1
                PipeSummaryTable(PipeSummaryLastRowUsed).PipeSize = PipeSize
                PipeSummaryTable(PipeSummaryLastRowUsed).Material = Material

                RowN = PipeSummaryLastRowUsed
            End If
            FindSummaryRowIndex = RowN
        End Function
#End Region

#Region "Pipe Data Writing Code"
        'WriteData routine is to write the data in the count list to the excel report
        Public Sub WriteData(ByVal Filename As String)

            ' Writes the first CSV section: one row per pipe with its header fields, its length
            ' per depth band, and its average, length, min and max. A final row gives the total
            ' length. Leading bands with no length in any row are left out.
            Dim RowIndex, ColumnIndex As Integer
            Dim FirstCount As Integer
            Dim sw As System.IO.StreamWriter
            Dim TotalLength As Double

            'first determine the first column to start writing at
            TotalLength = 0.0
            FirstCount = -1

            ' Finds the lowest band holding any length. Example: with increment 1 and all depths
            ' between 2 and 4, bands 0 and 1 are empty and FirstCount becomes 2.
            For ColumnIndex = 0 To MaxColumnIndex
                For RowIndex = 0 To LastRowUsed
                    If (CountList(RowIndex, ColumnIndex).Number <> 0) And _
                        (FirstCount = -1) Then
                        FirstCount = ColumnIndex
                    End If
                Next RowIndex
            Next ColumnIndex

            ' With no samples at all, every band from 0 up is written.
            If FirstCount = -1 Then
                FirstCount = 0
            End If

            'create the report text
            Try
                ' This writer opens without append and replaces any existing file. On an
                ' IOException the user is told and the error goes on to cmdOk_Click, so no later
                ' writer runs.
                sw = New System.IO.StreamWriter(Filename)
            Catch ex As System.IO.IOException
                ' The user is told here. Throw then passes the same exception on, so
                ' PipeDepthReport stops and cmdOk_Click keeps the dialog open.
                MsgBox("The report file could not be created." & vbCrLf & vbCrLf & _
                    ex.Message)
                Throw
            End Try

            'lets write a header row for the column range
            sw.Write("Pipe Name,Pipe Size,From MH,To MH,Material")

            'write the count range headers
            If (MaxColumnIndex >= 0) Then
                ' The band headers use row 0's edges with three decimals, for example
                ' "1.500-3.000".
                For ColumnIndex = FirstCount To MaxColumnIndex
                    sw.Write("," & _
                             Format(CountList(0, ColumnIndex).StartRange, "0.000") & "-" & _
                             Format(CountList(0, ColumnIndex).EndRange, "0.000"))
                Next ColumnIndex
            End If


            ' The band columns are followed by four data columns, in the same order as each pipe
            ' row writes them.
            sw.WriteLine(",Average, Length, Min Depth, Max Depth")

            'Write a row for each pipe
            For RowIndex = 0 To LastRowUsed
                'write the name
                sw.Write(NameList(RowIndex).Name & "," & _
                         NameList(RowIndex).PipeSize & "," & _
                         NameList(RowIndex).FromMH & "," & _
                         NameList(RowIndex).ToMH & "," & _
                         NameList(RowIndex).Material)

                'write the columns
                If MaxColumnIndex >= 0 Then
                    For ColumnIndex = FirstCount To MaxColumnIndex
                        sw.Write("," & CountList(RowIndex, ColumnIndex).Number.ToString)
                    Next ColumnIndex
                End If

                'Add the data columns
                sw.WriteLine("," & _
                    NameList(RowIndex).DepthAverage & "," & _
                    NameList(RowIndex).Length & "," & _
                    NameList(RowIndex).MinDepth.ToStringOnePlace & "," & _
                    NameList(RowIndex).MaxDepth.ToStringOnePlace)

                ' The pipe length is stored as text and converted back here for the total.
                TotalLength = TotalLength + NameList(RowIndex).Length.ToDouble
            Next RowIndex

            'Add blank columns

            'write blank entries
            sw.Write(",,,,")  'four commas
            ' The blank row has four commas plus one per written band. ",Total:," then places the
            ' label under Average and the total under Length.
            For ColumnIndex = FirstCount To MaxColumnIndex
                sw.Write(",")
            Next ColumnIndex

            sw.Write(",Total:,")
            sw.WriteLine(TotalLength.ToString)


            'Close the file
            sw.Close()
        End Sub
#End Region

#Region "Pipe Summary Writing Code"
        'WriteData routine is to write the data in the count list to the excel report
        Public Sub WriteSummaryData(ByVal Filename As String)

            ' Appends the pipe summary section. Each size and material row lists its length per
            ' band and a row total, and a final line gives the overall total.
            Dim RowIndex, ColumnIndex As Integer
            Dim FirstCount As Integer
            Dim sw As System.IO.StreamWriter
            Dim RowTotalLength As Double
            Dim TotalLength As Double

            'first determine the first column to start writing at
            TotalLength = 0.0
            FirstCount = -1

            ' The first non-empty band is found the same way WriteData finds it, but from the
            ' summary table.
            If MaxColumnIndex >= 0 Then
                For ColumnIndex = 0 To MaxColumnIndex
                    For RowIndex = 0 To PipeSummaryLastRowUsed
                        If (PipeSummaryCountList(RowIndex, ColumnIndex).Number <> 0) And _
                            (FirstCount = -1) Then
                            FirstCount = ColumnIndex
                        End If
                    Next RowIndex
                Next ColumnIndex
            End If

            If FirstCount = -1 Then
                FirstCount = 0
            End If

            'create the report text
            Try
                ' The second argument opens the file for append, so this section lands after
                ' whatever the earlier writer put there.
                sw = New System.IO.StreamWriter(Filename, True)
            Catch ex As System.IO.IOException
                ' An IOException here skips this section silently, without a message.
                Return
            End Try

            ' Two blank lines separate this section from the previous one.
            sw.WriteLine("")
            sw.WriteLine("")
            sw.Write("Pipe Size,Material")

            'write the count range headers
            If MaxColumnIndex >= 0 Then
                For ColumnIndex = FirstCount To MaxColumnIndex
                    sw.Write("," & _
                             Format(PipeSummaryCountList(0, ColumnIndex).StartRange, "0.000") & "-" & _
                             Format(PipeSummaryCountList(0, ColumnIndex).EndRange, "0.000"))
                Next ColumnIndex
            End If

            sw.Write(",Total")

            sw.WriteLine(" ")

            'Write a row for each pipe
            For RowIndex = 0 To PipeSummaryLastRowUsed
                RowTotalLength = 0.0
                'write the name
                sw.Write(PipeSummaryTable(RowIndex).PipeSize & "," & _
                         PipeSummaryTable(RowIndex).Material)

                'write the columns
                If MaxColumnIndex >= 0 Then
                    ' The row total adds only the bands that are written. The bands skipped before
                    ' FirstCount are empty anyway.
                    For ColumnIndex = FirstCount To MaxColumnIndex
                        sw.Write("," & PipeSummaryCountList(RowIndex, ColumnIndex).Number.ToString)
                        RowTotalLength = RowTotalLength + PipeSummaryCountList(RowIndex, ColumnIndex).Number
                    Next ColumnIndex
                End If
                sw.Write("," & RowTotalLength.ToString)

                sw.WriteLine(" ")
                TotalLength = TotalLength + RowTotalLength
            Next RowIndex

            'write blank entries
            sw.Write(",")  'one comma 
            ' One comma plus one per band puts "Total:" in the last band column and the grand
            ' total under Total.
            If MaxColumnIndex >= 0 Then
                For ColumnIndex = FirstCount To MaxColumnIndex
                    sw.Write(",")
                Next ColumnIndex
            End If

            ' The grand total is the sum of all summary row totals.
            sw.WriteLine("Total:," & TotalLength.ToString)

            sw.WriteLine(" ")

            'Close the file
            sw.Close()
        End Sub

        ''' <summary>
        ''' Adds a ceStructure record for the item's start structure and one for its end structure,
        ''' when present. Each record copies the name, inner size, rim and sump elevations, a
        ''' description with line breaks removed, and the "Cover" user property.
        ''' </summary>
        Public Sub ProcessStructure(ByVal CurrentPipe As PipeImportExportItem, MinD As Double)
            'this routine will add a structure to the list

            Try
                ' A missing structure at either end adds nothing. An InvalidCastException while
                ' reading stops any further adding for this item.
                If CurrentPipe.StartStructure IsNot Nothing Then
                    Dim myStruct As New ceStructure
                    myStruct.Name = CurrentPipe.StartStructure.Name
                    myStruct.StructureSize =
                        CurrentPipe.StartStructure.StructureInnerDiameterOrWidth
                    myStruct.RimElevation =
                        CurrentPipe.StartStructure.RimElevation
                    myStruct.SumpElevation =
                        CurrentPipe.StartStructure.SumpElevation
                    myStruct.Description =
                        FilterCRLF(CurrentPipe.StartStructure.Description)
                    myStruct.CoverType =
                        CurrentPipe.StartStructure.GetUdpProperty("Cover")

                    ' Records are added without keys, so a structure shared by two pipes is added
                    ' once for each.
                    ManHoles.Add(myStruct)
                End If
                If CurrentPipe.EndStructure IsNot Nothing Then
                    Dim myStruct As New ceStructure
                    myStruct.Name = CurrentPipe.EndStructure.Name
                    myStruct.StructureSize =
                        CurrentPipe.EndStructure.StructureInnerDiameterOrWidth
                    myStruct.RimElevation =
                        CurrentPipe.EndStructure.RimElevation
                    myStruct.SumpElevation =
                        CurrentPipe.EndStructure.SumpElevation
                    myStruct.Description =
                        FilterCRLF(CurrentPipe.EndStructure.Description)
                    myStruct.CoverType =
                        CurrentPipe.EndStructure.GetUdpProperty("Cover")

                    ManHoles.Add(myStruct)
                End If
            Catch ex As InvalidCastException
            End Try
        End Sub

        ''' <summary>
        ''' Removes line breaks so a description stays on one CSV line. Example: "Type A" + CRLF +
        ''' "Precast" becomes "Type APrecast". A string with only CR or only LF is returned
        ''' unchanged.
        ''' </summary>
        Private Function FilterCRLF(ByVal inparm As String) As String

            'this routine will remove crlf from the description
            If inparm.Contains(vbCrLf) Then
                Return inparm.Replace(vbCr, "").Replace(vbLf, "")
            Else
                Return inparm
            End If

        End Function

        ''' <summary>
        ''' Turns the current ManHoles list into summary rows by size, description and cover type.
        ''' Each call adds to the existing counts, so it must run only once per instance.
        ''' </summary>
        Private Sub BuildStructureSummaryData()
            Dim RowIndex, ColumnIndex As Integer
            Dim ManHole As ceStructure

            For Each ManHole In ManHoles

                'get the summary row for this summary
                RowIndex = FindSummaryStructureRowIndex(ManHole.StructureSize.ToString,
                                                        ManHole.Description,
                                                        ManHole.CoverType)

                'get the column index for this manhole
                ColumnIndex = FindStructureColumnIndex(ManHole.Depth)

                ' Each structure adds 1 to its depth band cell, a count rather than a length, and
                ' its depth to the row's total vertical depth.
                StructureSummaryCountList(RowIndex, ColumnIndex).Number = StructureSummaryCountList(RowIndex, ColumnIndex).Number + 1
                StructureSummaryTable(RowIndex).TotalVerticalDepth = StructureSummaryTable(RowIndex).TotalVerticalDepth + ManHole.Depth
                StructureSummaryTable(RowIndex).StructureCount = StructureSummaryTable(RowIndex).StructureCount + 1

            Next
        End Sub

        'Function to find the column index of a given value...will redim the array as needed
        Private Function FindStructureColumnIndex(ByVal TargetValue As Double) As Integer
            ' Finds a structure's depth band the same way FindColumnIndex does for pipes, growing
            ' only the structure table and capping it at 50 columns.
            Dim ColumnIndex As Integer = 0
            Dim RowIndex As Integer
            Dim Buffer As Double

            Buffer = StructureSummaryCountList(0, 0).EndRange
            Do While TargetValue > Buffer
                ColumnIndex = ColumnIndex + 1

                'test to see if we need to redim
                If ColumnIndex > StructureSummaryMaxColumnIndex Then 'redim
                    If ColumnIndex < 50 Then
                        ReDim Preserve StructureSummaryCountList(MaxRowIndex * 2 + 1, ColumnIndex)
                        StructureSummaryMaxColumnIndex = ColumnIndex 'update the maxcolumnIndex to the value we just set

                        'populate the elements in the new column and summary column
                        For RowIndex = 0 To MaxRowIndex + 1
                            StructureSummaryCountList(RowIndex, StructureSummaryMaxColumnIndex).StartRange = Buffer
                            StructureSummaryCountList(RowIndex, StructureSummaryMaxColumnIndex).EndRange = Buffer + ReportIncrement
                            StructureSummaryCountList(RowIndex, StructureSummaryMaxColumnIndex).Number = 0
                        Next
                    Else
                        'populate the last location with the target value
                        ColumnIndex = ColumnIndex - 1
                        'update the max column index date
                        For RowIndex = 0 To MaxRowIndex + 1
                            StructureSummaryCountList(RowIndex, StructureSummaryMaxColumnIndex).EndRange = TargetValue
                        Next
                    End If


                End If

                ' The upper edge of the band just reached is compared next, so the loop stops once
                ' the depth fits.
                Buffer = StructureSummaryCountList(0, ColumnIndex).EndRange
            Loop
            Return ColumnIndex
        End Function

        ''' <summary>
        ''' Returns the summary row for an exact match on size, description and cover type, adding a
        ''' zeroed row when none matches.
        ''' </summary>
        Private Function FindSummaryStructureRowIndex(ByVal StructureSize As String,
                                                      ByVal Description As String,
                                                      ByVal CoverType As String) As Integer
            Dim RowIndex As Integer
            Dim myRowIndex As Integer = -1

            'find the last row indexed for this name
            For RowIndex = 0 To StructureSummaryLastRowUsed
                If StructureSummaryTable(RowIndex).StructureSize = StructureSize And
                    StructureSummaryTable(RowIndex).Description = Description And
                    StructureSummaryTable(RowIndex).CoverType = CoverType Then
                    myRowIndex = RowIndex
                End If
            Next
            'if RowN = -1  then we need to add a row for this name
            If myRowIndex = -1 Then
                ' The structure summary holds up to twice the pipe count, matching the most
                ' structures the pipes can add.
                StructureSummaryLastRowUsed = StructureSummaryLastRowUsed + 1
                StructureSummaryTable(StructureSummaryLastRowUsed).StructureSize = StructureSize
                StructureSummaryTable(StructureSummaryLastRowUsed).Description = Description
                StructureSummaryTable(StructureSummaryLastRowUsed).CoverType = CoverType
                StructureSummaryTable(StructureSummaryLastRowUsed).StructureCount = 0
                StructureSummaryTable(StructureSummaryLastRowUsed).TotalVerticalDepth = 0.0

                myRowIndex = StructureSummaryLastRowUsed
            End If

            Return myRowIndex
        End Function


        'WriteData routine is to write the data in the structure list to the excel report
        Public Sub WriteStructureData(ByVal Filename As String)
            ' Appends the structure section: one row per structure after duplicates are removed,
            ' then the total depth.
            Dim MH As ceStructure

            ' Duplicates are removed from the shared list itself, so later readers of ManHoles see
            ' the reduced list too.
            RemoveDuplicateManHole()

            Dim TotalLength As Double

            TotalLength = 0.0

            'create the report text
            Dim sw As System.IO.StreamWriter
            Try
                ' Opened for append after the pipe section. An IOException skips this section
                ' without a message.
                sw = New System.IO.StreamWriter(Filename, True)
            Catch ex As System.IO.IOException
                Return
            End Try

            sw.WriteLine("")
            sw.WriteLine("Structure Name,Description, Structure Size,Rim Elevation,Sump Elevaton,Depth")

            For Each MH In ManHoles
                Dim mySS = MH.StructureSize

                ' Elevations and depth are written with two decimals. Only the description has its
                ' commas replaced.
                sw.WriteLine(String.Format("{0},{1},{2},{3:0.00},{4:0.00},{5:0.00}", _
                                           MH.Name, RemoveComma(MH.Description), mySS, MH.RimElevation,
                                           MH.SumpElevation, MH.Depth))

                TotalLength = TotalLength + MH.Depth
            Next MH

            ' The empty fields put the label in the fourth column and the total under Depth.
            sw.Write(String.Format(",,,Total Depth:,,{0:0.00}", TotalLength))

            'Close the file
            sw.Close()
        End Sub

        ''' <summary>
        ''' Keeps one structure per name, the one with the smallest Depth, then refills ManHoles
        ''' from the kept records.
        ''' </summary>
        Private Sub RemoveDuplicateManHole()

            Dim htManHoles As New Hashtable

            For Each mh As ceStructure In ManHoles

                'Check to see if the collection already has a manhole with the same name
                If htManHoles.Contains(mh.Name) Then
                    'if it does , see if the new manhole depth is less than the old depth (pick the minimum)
                    If CType(htManHoles(mh.Name), ceStructure).Depth > mh.Depth Then
                        ' Only a strictly smaller depth replaces the kept record; on a tie the
                        ' first one added stays.
                        htManHoles.Remove(mh.Name)
                        htManHoles.Add(mh.Name, mh)
                    End If
                Else
                    htManHoles.Add(mh.Name, mh)
                End If
            Next
            ' The list is cleared only after every record has been checked against the table.
            ManHoles.Clear()

            'ManHoles was cleared above after all the processing was done.
            Dim dict As IDictionaryEnumerator = htManHoles.GetEnumerator()

            'Now load the remaining manholes into ManHoles
            While dict.MoveNext()
                Dim de As DictionaryEntry = dict.Current
                Dim mh As ceStructure = de.Value

                ' The refilled order follows the Hashtable's enumeration, not the order the
                ' structures were added.
                ManHoles.Add(mh)
            End While

        End Sub

        ''' <summary>
        ''' Appends the structure summary: one row per size, description and cover type with total
        ''' depth and count, then the total number of structures.
        ''' </summary>
        Public Sub WriteStructureSummaryData(ByVal Filename As String)
            Dim RowIndex As Integer
            Dim TotalLength As Double

            ' Builds from ManHoles as it stands. In PipeDepthReport, WriteStructureData has
            ' already removed the duplicates by this point.
            BuildStructureSummaryData()

            TotalLength = 0.0

            'create the report text
            Dim sw As System.IO.StreamWriter
            Try
                sw = New System.IO.StreamWriter(Filename, True)
            Catch ex As System.IO.IOException
                Return
            End Try

            sw.WriteLine("")
            sw.WriteLine("")
            sw.Write("Size,Description,Cover Type,Total Vertical,Number of Structures")
            sw.WriteLine(" ")

            'Write a row for each Structure
            For RowIndex = 0 To StructureSummaryLastRowUsed
                sw.Write(String.Join(",",
                                    StructureSummaryTable(RowIndex).StructureSize,
                                    RemoveComma(StructureSummaryTable(RowIndex).Description),
                                    RemoveComma(StructureSummaryTable(RowIndex).CoverType),
                                    StructureSummaryTable(RowIndex).TotalVerticalDepth.ToString,
                                    StructureSummaryTable(RowIndex).StructureCount.ToString)
                        )
                sw.WriteLine(" ")
                ' The total is a count of structures, not a length, even though it is stored in
                ' TotalLength.
                TotalLength = TotalLength + StructureSummaryTable(RowIndex).StructureCount
            Next RowIndex

            'write blank entries
            sw.Write(",,,,")  'four commas
            ' Four commas put the label under the fifth header column, Number of Structures, with
            ' the count after it.
            sw.Write("Total:," & TotalLength.ToString)

            sw.WriteLine(" ")

            'Close the file
            sw.Close()
        End Sub

        ''' <summary>
        ''' Writes the structure summary with an extra band breakdown, so each row also shows how
        ''' many structures fall in each depth band. It builds the summary itself, so it must not
        ''' run on the same instance after WriteStructureSummaryData.
        ''' </summary>
        Public Sub WriteStructureSummaryDataWithDepthBreakdownTable(ByVal Filename As String)

            BuildStructureSummaryData()

            Dim RowIndex, ColumnIndex As Integer
            Dim FirstCount As Integer
            Dim sw As System.IO.StreamWriter
            Dim RowTotalLength As Double
            Dim TotalLength As Double

            'first determine the first column to start writing at
            TotalLength = 0.0
            FirstCount = -1

            ' Finds the first band holding any structure, using the structure band columns.
            For ColumnIndex = 0 To StructureSummaryMaxColumnIndex
                For RowIndex = 0 To StructureSummaryLastRowUsed
                    If (StructureSummaryCountList(RowIndex, ColumnIndex).Number <> 0) And
                        (FirstCount = -1) Then
                        FirstCount = ColumnIndex
                    End If
                Next RowIndex
            Next ColumnIndex

            If FirstCount = -1 Then
                FirstCount = 0
            End If

            'create the report text
            Try
                sw = New System.IO.StreamWriter(Filename, True)
            Catch ex As System.IO.IOException
                Return
            End Try

            sw.WriteLine("")
            sw.WriteLine("")
            sw.Write("Size,Description,Cover Type,Total Vertical,Number of Structures")

            'write the count range headers
            For ColumnIndex = FirstCount To StructureSummaryMaxColumnIndex
                sw.Write("," &
                         Format(StructureSummaryCountList(0, ColumnIndex).StartRange, "0.000") & "-" &
                         Format(StructureSummaryCountList(0, ColumnIndex).EndRange, "0.000"))
            Next ColumnIndex


            sw.Write(",Total")

            sw.WriteLine(" ")

            'Write a row for each Structure
            For RowIndex = 0 To StructureSummaryLastRowUsed
                RowTotalLength = 0.0
                'write the name
                sw.Write(String.Join(",",
                                    StructureSummaryTable(RowIndex).StructureSize,
                                    RemoveComma(StructureSummaryTable(RowIndex).Description),
                                    RemoveComma(StructureSummaryTable(RowIndex).CoverType),
                                    StructureSummaryTable(RowIndex).TotalVerticalDepth.ToString,
                                    StructureSummaryTable(RowIndex).StructureCount.ToString)
                        )

                'write the columns
                For ColumnIndex = FirstCount To StructureSummaryMaxColumnIndex
                    sw.Write("," & StructureSummaryCountList(RowIndex, ColumnIndex).Number.ToString)
                    RowTotalLength = RowTotalLength + StructureSummaryCountList(RowIndex, ColumnIndex).Number
                Next ColumnIndex
                sw.Write("," & RowTotalLength.ToString)

                sw.WriteLine(" ")
                TotalLength = TotalLength + RowTotalLength
            Next RowIndex

            'write blank entries
            sw.Write(",")  'one comma
            ' This loop writes one comma more than the number of bands, because it runs up to
            ' StructureSummaryMaxColumnIndex + 1.
            For ColumnIndex = FirstCount To StructureSummaryMaxColumnIndex + 1
                sw.Write(",")
            Next ColumnIndex

            sw.Write("Total:," & TotalLength.ToString)

            sw.WriteLine(" ")

            'Close the file
            sw.Close()
        End Sub

        ''' <summary>
        ''' Replaces commas with semicolons so a text value cannot split into extra CSV columns.
        ''' </summary>
        Private Function RemoveComma(ByVal invalue As String) As String
            Return invalue.Replace(",", ";")
        End Function
#End Region

    End Class

#End Region



End Class

End Namespace
