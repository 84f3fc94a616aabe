' Connects Civil 3D pipe networks and Excel through a tabbed dialog. The Next button on the second
' tab validates the input, then takes one of two paths: it either imports every network under a
' locked document and a single transaction, or switches to the pipe-selection tab and places the
' pipe picker there. Shared state such as the selected-pipe list, the used-pipe list, the cached
' part values and the qGL tab flags links the handlers, so the export path must run before the
' selected-pipe properties are read. Export runs are built by walking neighbor links from a run's
' first pipe and removing each visited pipe from a working list of candidates.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AECC.Interop.UiPipe

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    Friend WithEvents TabPageAdditionalSettings As System.Windows.Forms.TabPage
    Friend WithEvents lblExportHintCopyTemplate As System.Windows.Forms.Label
    Friend WithEvents lblExportHintInsertBlank As System.Windows.Forms.Label
    Friend WithEvents lblExportHintOverwrite As System.Windows.Forms.Label
    Friend WithEvents lblExportProcess As System.Windows.Forms.Label
    Friend WithEvents cboExportProcess As System.Windows.Forms.ComboBox
    Friend WithEvents chkUpdateDescription As CheckBox
    Friend WithEvents lblUpdateDescription As Label
    Friend WithEvents txtTemplateRow As TextBox
    Friend WithEvents lblTemplateRow As Label
    Friend WithEvents txtFamiliesColumn As TextBox
    Friend WithEvents txtFamiliesStartRow As TextBox
    Friend WithEvents lblFamily4 As Label
    Friend WithEvents lblFamily3 As Label
    Friend WithEvents lblFamily2 As Label
    Friend WithEvents lblFamly1 As Label
    Friend WithEvents cboWorkSheetNameFamilies As ComboBox
    Friend WithEvents chkExportListOfFamilies As CheckBox
    Friend WithEvents lblExportHintUpdateNoInsert As Label
    Friend WithEvents lblExportHintUpdateInsert As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents chkSkipFormulas As CheckBox
    Friend WithEvents cmdHelp1 As Button
    Friend WithEvents cmdHelp2 As Button
    Friend WithEvents cmdHelp3 As Button
    Friend WithEvents ColumnName As DataGridViewTextBoxColumn
    Friend WithEvents ColumnLetter As DataGridViewTextBoxColumn
    Friend WithEvents Note As DataGridViewTextBoxColumn
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents ButtonImportToCivil3D As Button
    Friend WithEvents ButtonExportToExcel As Button
    Friend WithEvents lblStatus As Label
    Friend WithEvents CheckBoxIgnoreNullStructures As CheckBox
    Friend WithEvents CheckBoxInsertEmptyLineBetweenRuns As CheckBox
    Friend WithEvents lstPipe As ListView
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblProxy As Windows.Forms.Label

    ''' <summary>
    ''' Pipe-picker control, created with the form but placed on the layout only when the export
    ''' path is chosen.
    ''' </summary>
    Private WithEvents SelectPipe As New ceSelectPipe
    Private Property HelpTopic As String


#End Region

    ''' <summary>
    ''' Creates empty working lists and the process-item collection, and captures the active pipe
    ''' document once, so later work uses the document that was active when the form opened.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        LastPipesInRun = New List(Of PipeRunPipe)
        PipeNames = New List(Of String)
        PipeIsLoaded = New PipeImportExportProcessItems
        ShouldMakeLarge = True
        PipeDoc = CType(ceApp.PipeCOMApp.ActiveDocument, IAeccPipeDocument)
        FirstTimeExport = True
        HelpTopic = ""
        PipeSizeReplacements = New List(Of SavedPartSizeItem)
    End Sub

    Public Sub ForceResize()

        ' Both dimensions are reset together, so an 800 by 500 form fails the height test and
        ' becomes 710 by 647, narrowing its width as well.
        If Me.Width < 710 Or Me.Height < 647 Then
            Me.Size = New Size(710, 647)
        End If

    End Sub

    Public ReadOnly Property SelectedPipesNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
        Get
            Return CurrentPipeNetwork
        End Get
    End Property


    ''' <summary>
    ''' Reads SelectedPipesList directly, so that list must already exist;
    ''' LoadSelectPipeListForExport creates it on the export path.
    ''' </summary>
    Public ReadOnly Property SelectedPipesCount As Integer
        Get
            Return SelectedPipesList.Count
        End Get
    End Property


    Public ReadOnly Property SelectedPipes As List(Of PipeRunPipe)
        Get
            Return SelectedPipesList
        End Get
    End Property

#Region "Import Form"


    Private Sub ccmdTab2Next_Click(sender As System.Object, e As System.EventArgs) Handles cmdTab2Next.Click

        ' An empty start row is rejected before anything is copied from the dialog.
        If txtStartRow.Text = "" Then
            MsgBox("Please enter a row to start on")
            Exit Sub
        End If
        ' Runs before the pipe-name check, which reads the variable txtPipeName rather than a
        ' control.
        MoveDialogToVariables()

        If txtPipeName = "" Then
            MsgBox("Pipe Name field must be specified")
            Exit Sub
        End If

        If rbtImportFromExcel.Checked Then
            SetLastTab()
            ' The import is one-shot: once the last tab is shown, Next is disabled and Cancel is
            ' relabeled Close.
            Me.cmdTab2Next.Enabled = False
            Me.cmdCancel2.Text = "Close"

            Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
            ' Database writes need the document locked and a transaction open; nothing from the
            ' import is kept unless Commit is reached.
            Using doc.LockDocument
                Using Trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
                    ' Part values are built on the first import only and reused on later clicks;
                    ' DoEvents lets the status label repaint before the slow construction.
                    If PipeNtwrkPartValues Is Nothing Then
                        Me.lblStatus.Text = "Please wait .... setting up..."
                        Application.DoEvents()
                        PipeNtwrkPartValues = New PipeNetworkPartValues(True)
                        Me.lblStatus.Text = ""
                    End If
                    ImportAllNetworks()
                    SaveSettings()
                    Trans.Commit()
                End Using
            End Using


        End If

        ' This test is independent of the import test, so the checked radio button alone decides
        ' which branch runs.
        If Me.rdbExport2Excel.Checked Then
            ' qGL_NextTab is cleared around the programmatic tab switch and restored afterward,
            ' and currentSelectedTab is kept in step with the selected index.
            qGL_NextTab = False
            currentSelectedTab = 2
            Me.TabControl1.SelectTab(2)
            qGL_NextTab = True
            LoadSelectPipeListForExport()
        End If


    End Sub
    Sub LoadSelectPipeListForExport()
        ' The hidden label marks the slot: the picker takes its anchor and cell 0,0 of the panel,
        ' spanning three rows.
        Me.lblProxy.Visible = False
        Me.SelectPipe.TabIndex = 1
        Me.SelectPipe.Anchor = Me.lblProxy.Anchor
        TableLayoutPanel2.Controls.Add(Me.SelectPipe, 0, 0)
        TableLayoutPanel2.SetRowSpan(Me.SelectPipe, 3)

        ' Keeps any earlier selection and creates the list only when none exists.
        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New List(Of PipeRunPipe)
        End If

    End Sub

    Public Sub SetLastTab()
        ' Shrinks the form and its minimum size to 225 by 150, then selects tab 3 with the same
        ' qGL_NextTab bracketing and sets qGL_StayOnLastTab.
        Me.Size = New System.Drawing.Size(225, 150)
        Me.MinimumSize = New System.Drawing.Size(225, 150)

        qGL_NextTab = False
        currentSelectedTab = 3
        Me.TabControl1.SelectTab(3)
        qGL_NextTab = True
        qGL_StayOnLastTab = True


    End Sub

#End Region

#Region "Export From Civil 3D"
    Private Sub GetConnectedPipes(ByRef CurrentPipe As PipeImportExportItem, ByVal GoDownStream As Boolean)

        'Will be the current pipe
        Dim pipeRunPipe As PipeRunPipe

        Dim shortPipeList As New List(Of PipeRunPipe)
        ' Candidates are the selected pipes not already used by another run; Except also drops
        ' duplicates.
        shortPipeList = qGL_SelectedPipes.Except(qGL_LsOfUsedPipes).ToList

        ' The walk starts from the run's first pipe and stops when the neighbor lookup returns
        ' Nothing.
        pipeRunPipe = CurrentPipe.ExportPipeGroup.Item(0)
        If pipeRunPipe IsNot Nothing Then
            While pipeRunPipe IsNot Nothing
                Dim pipeProcessItem As PipeImportExportProcessItem = FindPipeProcessItem(CType(pipeRunPipe.pipeAeccObj, Autodesk.AECC.Interop.Pipe.IAeccPipe).Name)
                pipeProcessItem.IsLoaded = True
                CurrentPipe.AddPipe(pipeRunPipe)
                ' Each visited pipe leaves the candidate list before the next lookup, which is
                ' given that shrunken list.
                RemovePipeByName(shortPipeList, pipeRunPipe.PipeName)
                If GoDownStream Then
                    pipeRunPipe = pipeRunPipe.GetDownStreamPipe(shortPipeList)
                Else
                    pipeRunPipe = pipeRunPipe.GetUpStreamPipe(shortPipeList)
                End If
            End While

        End If
    End Sub

    ''' <summary>
    ''' Same walk, but the caller owns the candidate list, so removals persist across calls and a
    ''' pipe taken by one run is not offered to the next. Process items are found by PipeName here,
    ''' not by the Civil 3D object name.
    ''' </summary>
    Private Sub GetConnectedPipes(ByRef CurrentPipe As PipeImportExportItem, ByRef shortPipeList As List(Of PipeRunPipe), ByRef totalPipeList As List(Of PipeRunPipe), ByVal GoDownStream As Boolean)

        'Will be the current pipe
        Dim pipeRunPipe As PipeRunPipe

        pipeRunPipe = CurrentPipe.ExportPipeGroup.Item(0)
        If pipeRunPipe IsNot Nothing Then
            While pipeRunPipe IsNot Nothing
                Dim pipeProcessItem As PipeImportExportProcessItem = FindPipeProcessItem(pipeRunPipe.PipeName)
                pipeProcessItem.IsLoaded = True
                CurrentPipe.AddPipe(pipeRunPipe)
                RemovePipeByName(shortPipeList, pipeRunPipe.PipeName)

                If GoDownStream Then
                    pipeRunPipe = pipeRunPipe.GetUpStreamPipe(shortPipeList)
                Else
                    pipeRunPipe = pipeRunPipe.GetDownStreamPipe(shortPipeList)
                End If
            End While

        End If
    End Sub
    Private Sub RemovePipeByName(ByRef shortPipeList As List(Of PipeRunPipe), pipeName As String)
        Dim lstPipeNames = From p As PipeRunPipe In shortPipeList Where p.PipeName = pipeName Select p

        ' Matches are copied to a separate list first, because removing from shortPipeList while
        ' the query is still enumerating it would throw. Every pipe with the name is removed, and
        ' no match leaves the list unchanged.
        Dim lst As List(Of PipeRunPipe) = lstPipeNames.ToList

        For Each pp As PipeRunPipe In lst
            shortPipeList.Remove(pp)
        Next

    End Sub


#End Region

End Class
