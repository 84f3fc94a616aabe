' Part of a Windows Forms dialog that edits rows in a grid. It declares a set of DataGridView text
' box columns, a constructor that prepares the form's working collections around the designer's
' InitializeComponent call, and a property for showing a message label. The constructor has to run
' InitializeComponent before it reads any column's Index, because the list of right-click columns
' it builds stores column positions rather than column objects. The Civil imports bring Civil 3D
' API types into scope for the class.
Imports Civil = Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports System.ComponentModel

Partial Public Class frmPipeEdit6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these columns' events. Each one is a plain text
    ''' box column, so its cells hold free text rather than a fixed list of choices.
    ''' </summary>
    Friend WithEvents PipeEditEndStructSumpElevDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndStructDiameterDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndStructDropDataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndStructDropCenterDataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndStructAngleDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditAlignmentNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeDescriptionDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeLengthDataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeDiameterValueDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipePartFamilyDropDownDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeThicknessDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditStartInvertDataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndInvertDataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditSlopeDataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditMaterialDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditStartObvertDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndObvertDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeRunNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe1DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe2DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe3DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe1DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe2DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe3DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe4DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditSortOrderDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditStartInvertProjectedDataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndInvertProjectedDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe5DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe6DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe7DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe8DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe9DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe10DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe11DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe5DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe6DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe7DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe8DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe9DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe10DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe11DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe4DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeDiameterDropDownDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeHeightValueDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeWidthValueDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents PipeEditPipeShapeTypeDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents PipeEditStartStructRadiusDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndStructRadiusDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' hlpTopic is stored in HelpTopic exactly as given. Nothing here checks it, so an empty or
    ''' Nothing topic is kept unchanged.
    ''' </summary>
    Sub New(ByVal hlpTopic As String)
        ' These two are assigned before InitializeComponent. Any code of this form that runs while
        ' the designer builds its controls therefore finds DropDownBindings already created and
        ' e_Button already cleared.
        DropDownBindings = New Collection()
        e_Button = Nothing

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SelectedCellRows = New List(Of Integer)
        'RightClickColumns
        AllowRightClickColumns = New List(Of Integer)
        ' Records the grid column positions where right-click handling is allowed. Index is the
        ' column's position in its grid's Columns collection, so these reads must come after
        ' InitializeComponent, and a column not yet added to a grid reports -1. Index is stored
        ' rather than DisplayIndex, so dragging a column to a new visual slot does not change what
        ' matches: a column at Index 7 moved to display slot 2 still matches 7.
        AllowRightClickColumns.Add(pipeEditPipePartFamilyDropDown.Index)
        AllowRightClickColumns.Add(pipeEditPipeDiameterValue.Index)
        AllowRightClickColumns.Add(pipeEditPipeHeightValue.Index)
        AllowRightClickColumns.Add(pipeEditPipeWidthValue.Index)
        AllowRightClickColumns.Add(pipeEditPipeDiameterDropDown.Index)
        ' The list ends with six entries. List(Of Integer) keeps duplicates, so if two of these
        ' fields were the same column its index would appear twice, which is harmless for
        ' membership checks.
        AllowRightClickColumns.Add(pipeEditSlopeDataGridViewTextBoxColumn.Index)
        '*******************************************
        ' Add any initialization after the InitializeComponent() call.
        HelpTopic = hlpTopic

    End Sub

    ''' <summary>
    ''' Public property to set the text of the lblMessageToUser label and make it visable.
    ''' </summary>
    ''' <value>String value</value>
    ''' <returns>String value </returns>
    ''' <remarks></remarks>
    Public Property MessageToUser() As String
        Get
            ' Returns the label's current text whether or not the label is visible.
            Return lblMessageToUser.Text
        End Get
        Set(ByVal value As String)
            ' Setting any value, even an empty string, makes the label visible. This setter never
            ' hides the label, so clearing the message leaves an empty label that is still shown.
            lblMessageToUser.Text = value
            lblMessageToUser.Visible = True


        End Set
    End Property



End Class
