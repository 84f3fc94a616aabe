' Drives the export/import dialog. The constructor sets up shared collections and flags. The tab-2
' Next button checks its input, copies dialog values into variables, and then branches. For
' import, it builds part values once, imports all networks inside a locked document and a
' transaction, and jumps to the last tab. For export, it moves to tab 2 and hosts the
' pipe-selection control. GetConnectedPipes walks from a group's first pipe to neighbouring pipes,
' marking each one loaded and removing it from a working list.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Color = System.Drawing.Color
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Math

Imports Autodesk.Civil
Imports Autodesk.Aec

Imports CivilEssentials.ModPipeFunctions

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    Private Property HelpTopic As String
    Dim IsCheckSumps As Boolean = True

    Public qGL_SelectedPipes As New List(Of PipeRunPipe)
    Public qGL_Go As Boolean = False
    Public qGL_NextTab As Boolean = True
    Public qGL_TabI As Integer = 0
    Public qGL_StayOnLastTab As Boolean = False
    Public qGL_StartIndexRow As Integer = -1
    ''' <summary>
    ''' Pipes already placed in a group; the first GetConnectedPipes overload subtracts them from
    ''' qGL_SelectedPipes to build its working list.
    ''' </summary>
    Public qGL_LsOfUsedPipes As New List(Of PipeRunPipe)
    Public qGL_ListOfPipeRuns As New List(Of PipeRun)

    Private WithEvents SelectPipe As New ceSelectPipe
    Private currentSelectedTab As Integer = 0


    ''' <summary>
    ''' Shared lists and flags are created here so tab handlers never see Nothing; PipeDoc captures
    ''' whichever COM document is active when the form is constructed.
    ''' </summary>
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        LastPipesInRun = New List(Of PipeRunPipe)
        PipeNames = New List(Of String)
        PipeIsLoaded = New PipeImportExportProcessItems
        ShouldMakeLarge = True
        PipeDoc = ceApp.PipeCOMApp.ActiveDocument
        FirstTimeExport = True
        HelpTopic = ""
        PipeSizeReplacements = New List(Of SavedPartSizeItem)
    End Sub

    Public Sub ForceResize()
        ' If either dimension is under the minimum, both are reset. For example, 700 by 800
        ' becomes 710 by 647, so the height shrinks too.
        If Me.Width < 710 Or Me.Height < 647 Then
            Me.Size = New Size(710, 647)
        End If
    End Sub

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

    Private Sub ccmdTab2Next_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) Handles cmdTab2Next.Click
        ' The start row is checked before MoveDialogToVariables, but the pipe name is checked only
        ' after, because txtPipeName is read from the copied variables.
        If txtStartRow.Text = "" Then
            MsgBox("Please enter a row to start on")
            Return
        End If
        MoveDialogToVariables()
        If txtPipeName = "" Then
            MsgBox("Pipe Name field must be specified")
            Return
        End If
        If rbtImportFromExcel.Checked = True Then
            SetLastTab()
            cmdTab2Next.Enabled = False
            cmdCancel2.Text = "Close"

            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = HostApplicationServices.WorkingDatabase
            ' The document lock is taken before the transaction starts. Commit runs only after
            ' both the import and SaveSettings succeed; if either throws, the
            ' undisposed-uncommitted transaction is aborted when disposed.
            Using doclock As DocumentLock = doc.LockDocument()
                Using currentTrans As Transaction = db.TransactionManager.StartTransaction()
                    ' Part values are built only on the first import and reused afterwards.
                    ' DoEvents lets the status label repaint before the slow construction.
                    If PipeNtwrkPartValues Is Nothing Then
                        lblStatus.Text = "Please wait .... setting up..."
                        System.Windows.Forms.Application.DoEvents()
                        PipeNtwrkPartValues = New PipeNetworkPartValues(True)
                        lblStatus.Text = ""
                    End If
                    ImportAllNetworks()
                    SaveSettings()
                    currentTrans.Commit()
                End Using 'Trans
            End Using 'lock
        End If
        If rdbExport2Excel.Checked = True Then
            ' qGL_NextTab is cleared around each SelectTab call made from code and set back to
            ' True afterwards.
            qGL_NextTab = False
            currentSelectedTab = 2
            TabControl1.SelectTab(2)
            qGL_NextTab = True
            LoadSelectPipeListForExport()
            Return
        End If

    End Sub

    ''' <summary>
    ''' The selection control takes lblProxy's place and anchoring and spans three rows. An existing
    ''' SelectedPipesList is kept, so an earlier selection survives.
    ''' </summary>
    Public Sub LoadSelectPipeListForExport()
        lblProxy.Visible = False
        SelectPipe.TabIndex = 1
        SelectPipe.Anchor = lblProxy.Anchor
        TableLayoutPanel2.Controls.Add(SelectPipe, 0, 0)
        TableLayoutPanel2.SetRowSpan(SelectPipe, 3)
        If SelectedPipesList Is Nothing Then
            SelectedPipesList = New List(Of PipeRunPipe)
        End If
    End Sub

    Public Sub SetLastTab()
        ' Shrinks the form to a small status view; MinimumSize is lowered as well, or the smaller
        ' Size could not take effect.
        Me.Size = New Size(225, 150)

        ' Set the minimum form size.  
        Me.MinimumSize = New System.Drawing.Size(225, 150)
        qGL_NextTab = False
        currentSelectedTab = 3
        TabControl1.SelectTab(3)
        qGL_NextTab = True
        qGL_StayOnLastTab = True
    End Sub

    'Will search for pipes up or down stream and will put them into a separate array to allow for export by groups
    Private Sub GetConnectedPipes(ByRef CurrentPipe As PipeImportExportItem,
                                  ByVal GoDownStream As Boolean)
        Dim pipeFitting As PipeRunPipe
        Dim shortPipeList As New List(Of PipeRunPipe) 'Copy list of pipes and remove as we go through

        ' Except also drops duplicates, so the working list holds each unused selected pipe once.
        shortPipeList = qGL_SelectedPipes.Except(qGL_LsOfUsedPipes).ToList

        ' The walk starts at the group's first pipe, and AddPipe is called for it too, just like
        ' for every pipe found later.
        pipeFitting = CurrentPipe.ExportPipeGroup(0)
        If Not pipeFitting Is Nothing Then
            Do
                Dim CPItem As PipeImportExportProcessItem = FindPipeProcessItem(pipeFitting.pipeAeccObj.Name)
                CPItem.IsLoaded = True
                CurrentPipe.AddPipe(pipeFitting)
                ' Removing the visited pipe before looking for its neighbour stops the search from
                ' returning it again. For a chain A-B-C: A is removed and B is found, then C;
                ' after C the list is empty, the lookup gives Nothing and the loop ends.
                RemovePipeByName(shortPipeList, pipeFitting.PipeName)
                If GoDownStream = True Then
                    pipeFitting = pipeFitting.GetDownStreamPipe(shortPipeList)
                Else
                    pipeFitting = pipeFitting.GetUpStreamPipe(shortPipeList)
                End If
            Loop Until pipeFitting Is Nothing
        End If
    End Sub

    ''' <summary>
    ''' This overload works on the caller's working list, so pipes removed here stay removed for the
    ''' caller's later walks. Lookups use PipeName rather than pipeAeccObj.Name.
    ''' </summary>
    Private Sub GetConnectedPipes(ByRef CurrentPipe As PipeImportExportItem,
                                  ByRef shortPipeList As List(Of PipeRunPipe),
                                  ByRef totalPipeList As List(Of PipeRunPipe),
                                  ByVal GoDownStream As Boolean)
        Dim pipeFitting As PipeRunPipe = CurrentPipe.ExportPipeGroup(0)
        If Not pipeFitting Is Nothing Then
            Do
                Dim CPItem As PipeImportExportProcessItem = FindPipeProcessItem(pipeFitting.PipeName)
                CPItem.IsLoaded = True
                CurrentPipe.AddPipe(pipeFitting)
                RemovePipeByName(shortPipeList, pipeFitting.PipeName)
                If (GoDownStream = True) Then
                    pipeFitting = pipeFitting.GetUpStreamPipe(shortPipeList)
                Else
                    pipeFitting = pipeFitting.GetDownStreamPipe(shortPipeList)
                End If
            Loop Until pipeFitting Is Nothing
        End If
    End Sub

    Private Sub RemovePipeByName(ByRef shortPipeList As List(Of PipeRunPipe),
                                 ByVal pipeName As String)
        ' Every entry with the matching name is removed. Matches are copied to a separate list
        ' first, because removing items while enumerating a query over the same list would throw.
        Dim pipe_DeleteList = (From p As PipeRunPipe In shortPipeList
                               Where p.PipeName = pipeName
                               Select p).ToList
        For Each pi As PipeRunPipe In pipe_DeleteList
            shortPipeList.Remove(pi)
        Next
    End Sub

End Class
