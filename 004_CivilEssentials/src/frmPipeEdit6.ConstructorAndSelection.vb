' A pipe-edit form whose constructor records the help topic and which grid columns allow
' right-clicks, and whose SelectResultBuffer setter drives the whole refresh. Assigning a buffer
' loads its pipes into PipeEditTable, sets the error notices from the error count and loads part
' families for the table's current network. Every assignment, even Nothing, then reloads pipe
' parts, reads the saved settings, marks initialization complete and applies the pipe-edit
' settings, in that order.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports CADapp = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Data.OleDb

Imports CivilEssentials.CEACEssentials
Imports Autodesk.AutoCAD.LayerManager
Imports CivilEssentials.frmPipeEdit1
Imports Autodesk.AutoCAD.Internal
Imports CivilEssentials.C3D_Essentials

Partial Public Class frmPipeEdit6
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal hlpTopic As String)
        InitializeComponent()
        SelectedCellRows = New List(Of Integer)

        'Allow right click on the following columns only
        AllowRightClickColumns = New List(Of Integer)
        ' Column indexes are read from the designer-built columns, so this must follow
        ' InitializeComponent.
        AllowRightClickColumns.Add(pipeEditPipePartFamilyDropDown.Index)
        AllowRightClickColumns.Add(pipeEditPipeDiameterValue.Index)
        AllowRightClickColumns.Add(pipeEditPipeHeightValue.Index)
        AllowRightClickColumns.Add(pipeEditPipeWidthValue.Index)
        AllowRightClickColumns.Add(pipeEditPipeDiameterDropDown.Index)
        AllowRightClickColumns.Add(pipeEditSlopeDataGridViewTextBoxColumn.Index)

        HelpTopic = hlpTopic
    End Sub

    Public Property MessageToUser() As String
        Get
            Return lblMessageToUser.Text
        End Get
        Set(ByVal value As String)
            lblMessageToUser.Text = value
            ' Assigning any text, even an empty string, also makes the label visible.
            lblMessageToUser.Visible = True
        End Set
    End Property

    ''' <summary>
    ''' Setting this loads the pipes from the selection buffer and refreshes the whole form; setting
    ''' Nothing shows the no-pipes notice and hides the error notice.
    ''' </summary>
    Public Property SelectResultBuffer() As ResultBuffer
        Get
            Return _SelectResultBuffer
        End Get
        Set(ByVal value As ResultBuffer)
            _SelectResultBuffer = value
            If _SelectResultBuffer IsNot Nothing Then
                Me.PipeEdit.PipeEditTable.LoadPipesFromSelectResultBuffer(_SelectResultBuffer)
                lblNoPipes.Visible = False
                ' Loading the pipes sets NumberOfErrors, so this check must follow the load.
                If Me.PipeEdit.PipeEditTable.NumberOfErrors > 0 Then
                    lblError.Visible = True
                    cmdHere.Visible = True
                Else
                    lblError.Visible = False
                    cmdHere.Visible = False
                End If
                ' The current network is taken from the table after loading, so part families
                ' follow the newly loaded pipes.
                LoadPartFamilies(Me.PipeEdit.PipeEditTable.CurrentPipeNetwork)
            Else
                ' The error label and its button are hidden, so no earlier error notice stays
                ' shown.
                lblNoPipes.Visible = True
                lblError.Visible = False
                cmdHere.Visible = False
            End If
            ' These four steps run both with a buffer and with Nothing.
            Load_All_PipeParts()
            qF_ReadDictonaryToTabSettings()
            ' The flag is set before DoPipeEditSettings, so that call already sees initialization
            ' as complete.
            IsInitializeCompleted = True
            DoPipeEditSettings()
        End Set
    End Property

End Class
