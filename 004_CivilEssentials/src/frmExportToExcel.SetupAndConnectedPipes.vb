' Handles the dialog's setup step and gathers runs of connected pipes. The Next handler validates
' the inputs. It then either imports all networks inside a document lock and transaction, or
' switches to the export tab and docks the pipe selector there. Both GetConnectedPipes overloads
' walk outward from a run's first pipe, marking each pipe as loaded and removing it from a
' candidate list so that no pipe is reached twice. Option Compare Text makes the string tests here
' case-insensitive, including pipe-name matching.
Option Compare Text

Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    Private Property HelpTopic As String
        Get
            Return _HelpTopic
        End Get
        Set(ByVal value As String)
            _HelpTopic = value
        End Set
    End Property


    Private IsCheckSumps As Boolean = True

    Private WithEvents SelectPipe As New ceSelectPipe
    Public qGL_SelectedPipes As New List(Of PipeRunPipe)
    Public qGL_Go As Boolean = False
    Public qGL_NextTab As Boolean = True
    Public qGL_TabI As Integer = 0
    Public qGL_StayOnLastTab As Boolean = False
    Public qGL_StartIndexRow As Integer = -1
    Public qGL_LsOfUsedPipes As New List(Of PipeRunPipe)
    Public qGL_ListOfPipeRuns As New List(Of PipeRun)
    ''' <summary>
    ''' Kept in step with each SelectTab call made in code: 2 for the export tab, 3 for the last
    ''' tab.
    ''' </summary>
    Private currentSelectedTab As Integer = 0

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        LastPipesInRun = New List(Of PipeRunPipe)
        PipeNames = New List(Of String)
        PipeIsLoaded = New PipeImportExportProcessItems

        ShouldMakeLarge = True
        ' The active pipe document is captured only once, when the form is built.
        PipeDoc = ceApp.PipeCOMApp.ActiveDocument

        FirstTimeExport = True
        HelpTopic = ""


        PipeSizeReplacements = New List(Of SavedPartSizeItem)
    End Sub

    Public Sub ForceResize()
        ' Both dimensions are reset together, so 800x600 becomes 710x647 and the width shrinks.
        If Me.Width < 710 Or Me.Height < 647 Then
            Me.Size = New Size(710, 647)
        End If
    End Sub

#Region "Select Pipes"
#End Region


#Region "Export Pipe Network to Excel"
    Public ReadOnly Property SelectedPipesNetwork As AeccPipeNetwork
        Get
            Return CurrentPipeNetwork
        End Get
    End Property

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


#End Region

    Private Sub ccmdTab2Next_Click(sender As System.Object, e As System.EventArgs) Handles cmdTab2Next.Click
        ' An empty start row stops the handler before MoveDialogToVariables copies the dialog
        ' values.
        If txtStartRow.Text = "" Then
            MsgBox("Please enter a row to start on")
            Exit Sub
        Else
            MoveDialogToVariables()

            If txtPipeName = "" Then
                MsgBox("Pipe Name field must be specified")
                Exit Sub
            End If
            ' The import branch does not exit, so the export check below still runs afterwards.
            If rbtImportFromExcel.Checked Then
                SetLastTab()
                cmdTab2Next.Enabled = False
                cmdCancel2.Text = "Close"
                Dim pipeDocument As Document = Application.DocumentManager.MdiActiveDocument
                Dim pipeDatabase As Database = HostApplicationServices.WorkingDatabase
                ' If anything throws before Commit, disposing the transaction aborts the whole
                ' import and SaveSettings.
                Using dl As DocumentLock = pipeDocument.LockDocument
                    Using ftr As Transaction = pipeDatabase.TransactionManager.StartTransaction
                        If PipeNtwrkPartValues Is Nothing Then
                            lblStatus.Text = "Please wait .... setting up..."
                            ' DoEvents lets the status text paint before the slow
                            ' PipeNetworkPartValues setup, which is built only once and then
                            ' reused.
                            System.Windows.Forms.Application.DoEvents()
                            PipeNtwrkPartValues = New PipeNetworkPartValues(True)
                            lblStatus.Text = ""
                        End If
                        ImportAllNetworks()
                        SaveSettings()
                        ftr.Commit()
                    End Using
                End Using
            End If
            If rdbExport2Excel.Checked Then
                ' qGL_NextTab is lowered only while the tab is switched in code and raised again
                ' straight after.
                qGL_NextTab = False
                currentSelectedTab = 2
                TabControl1.SelectTab(2)
                qGL_NextTab = True

                LoadSelectPipeListForExport()

                Exit Sub
            End If

        End If
    End Sub
    Public Sub LoadSelectPipeListForExport()
        lblProxy.Visible = False

        SelectPipe.TabIndex = 1
        SelectPipe.Anchor = lblProxy.Anchor
        ' The selector takes the hidden proxy label's cell and anchoring and spans three rows of
        ' the layout.
        TableLayoutPanel2.Controls.Add(SelectPipe, 0, 0)
        TableLayoutPanel2.SetRowSpan(SelectPipe, 3)

        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New List(Of PipeRunPipe)
        End If
    End Sub
    Public Sub SetLastTab()
        ' The form also gets a 225x150 minimum size, and qGL_StayOnLastTab marks that the final
        ' tab has been reached.
        Me.Size = New Size(225, 150)
        Me.MinimumSize = New Size(225, 150)
        qGL_NextTab = False
        currentSelectedTab = 3
        TabControl1.SelectTab(3)
        qGL_NextTab = True
        qGL_StayOnLastTab = True
    End Sub


    Private Sub GetConnectedPipes(ByRef CurrentPipe As PipeImportExportItem, ByVal GoDownStream As Boolean)

        Dim ANewPipe As PipeRunPipe
        Dim CivilPipeNames As New List(Of PipeRunPipe)
        ' Candidates are the selected pipes not yet used, so the walk never adds a pipe already
        ' taken by another run.
        CivilPipeNames = qGL_SelectedPipes.Except(qGL_LsOfUsedPipes).ToList()
        ANewPipe = CurrentPipe.ExportPipeGroup(0)
        If Not (ANewPipe Is Nothing) Then
            Do Until ANewPipe Is Nothing
                Dim TempPipeInfo As PipeImportExportProcessItem = FindPipeProcessItem(ANewPipe.pipeAeccObj.Name)
                TempPipeInfo.IsLoaded = True
                CurrentPipe.AddPipe(ANewPipe)
                ' Dropping the current pipe from the candidates stops the neighbour lookup from
                ' returning to it, and the loop ends when no candidate neighbour is found.
                RemovePipeByName(CivilPipeNames, ANewPipe.PipeName)
                If GoDownStream Then
                    ANewPipe = ANewPipe.GetDownStreamPipe(CivilPipeNames)
                Else
                    ANewPipe = ANewPipe.GetUpStreamPipe(CivilPipeNames)
                End If
            Loop
        End If
    End Sub
    ''' <summary>
    ''' Works on the caller's shortPipeList directly, so the caller sees the removals. It follows
    ''' GetUpStreamPipe when GoDownStream is True and GetDownStreamPipe otherwise.
    ''' </summary>
    Private Sub GetConnectedPipes(ByRef CurrentPipe As PipeImportExportItem, ByRef shortPipeList As List(Of PipeRunPipe), ByRef totalPipeList As List(Of PipeRunPipe), ByVal GoDownStream As Boolean)

        Dim ANewPipe As PipeRunPipe
        ANewPipe = CurrentPipe.ExportPipeGroup(0)
        If Not (ANewPipe Is Nothing) Then
            Do Until ANewPipe Is Nothing
                Dim TempPipeInfo As PipeImportExportProcessItem = FindPipeProcessItem(ANewPipe.PipeName)
                TempPipeInfo.IsLoaded = True
                CurrentPipe.AddPipe(ANewPipe)
                RemovePipeByName(shortPipeList, ANewPipe.PipeName)
                If GoDownStream Then
                    ANewPipe = ANewPipe.GetUpStreamPipe(shortPipeList)
                Else
                    ANewPipe = ANewPipe.GetDownStreamPipe(shortPipeList)
                End If
            Loop
        End If
    End Sub
    Private Sub RemovePipeByName(ByRef shortPipeList As List(Of PipeRunPipe), ByVal pipeName As String)
        Dim Query = From anItem As PipeRunPipe In shortPipeList Where (anItem.pipeAeccObj.Name = pipeName) Select anItem
        ' The matches are copied into a list first, so removing items does not change the
        ' collection being enumerated. Every pipe with the name is removed, and an empty list
        ' simply removes nothing.
        Dim pipesToRemove As List(Of PipeRunPipe) = Query.ToList()
        For Each anItem In pipesToRemove
            shortPipeList.Remove(anItem)
        Next
    End Sub

End Class
