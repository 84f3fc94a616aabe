' Declares the designer-managed part of a Windows Form that edits pipe data in a grid made of text
' box columns, together with the fields the form's logic shares across its event handlers. The
' grid columns cover structure drops, angles and radii, pipe names and sizes, inverts, obverts,
' slope, material, run name, sort order, and the previous and next pipe links. The state fields
' hold the Civil 3D document, a second selection form, an AutoCAD result buffer, drop-down
' bindings, and the position and button of the last right-click in the grid.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPipeEdit6
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each column is declared WithEvents, so procedures elsewhere in the class can attach to its
    ''' events with Handles clauses.
    ''' </summary>
    Friend WithEvents PipeEditEndStructDropDataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndStructDropCenterDataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndStructAngleDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditAlignmentNameDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeNameDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeDescriptionDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeLengthDataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeDiameterValueDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipePartFamilyDropDownDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeThicknessDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditStartInvertDataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndInvertDataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditSlopeDataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditMaterialDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditStartObvertDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndObvertDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeRunNameDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    ''' <summary>
    ''' There are eleven next-pipe columns and eleven previous-pipe columns, numbered 1 to 11, but
    ''' they are not declared in numeric order.
    ''' </summary>
    Friend WithEvents PipeEditNextPipe1DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe2DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe3DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe1DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe2DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe3DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe4DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditSortOrderDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditStartInvertProjectedDataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndInvertProjectedDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe5DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe6DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe7DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe8DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe9DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe10DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPrevPipe11DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe5DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe6DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe7DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe8DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe9DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe10DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNextPipe11DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    ''' <summary>
    ''' NextPipe4 is declared after NextPipe11. The order of field declarations does not affect
    ''' where the column appears; the DataGridView's column collection and DisplayIndex control
    ''' that.
    ''' </summary>
    Friend WithEvents PipeEditNextPipe4DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeDiameterDropDownDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeHeightValueDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeWidthValueDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeShapeTypeDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditStartStructRadiusDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndStructRadiusDataGridViewTextBoxColumn As DataGridViewTextBoxColumn

    ''' <summary>
    ''' The run-selection form is public, so code outside this form can reach it.
    ''' </summary>
    Public Selectform As frmPipeEdit4SelectRun
    ''' <summary>
    ''' An AutoCAD ResultBuffer holds a list of typed values. It stays Nothing until something
    ''' assigns it.
    ''' </summary>
    Public _SelectResultBuffer As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
    Private PartsForm As frmPipeEdit4SelectParts

    ''' <summary>
    ''' ReturnCode and HelpTopic are public strings that code outside the form can read or set. Both
    ''' are Nothing until assigned.
    ''' </summary>
    Public ReturnCode As String
    Public HelpTopic As String
    ''' <summary>
    ''' This starts as False when the form is created, which lets handlers tell whether
    ''' initialization has finished.
    ''' </summary>
    Private IsInitializeCompleted As Boolean
    Dim doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument  'This is your civil 3d document.
    ''' <summary>
    ''' A Visual Basic Collection is indexed from 1, not 0. It is created together with the form, so
    ''' it is never Nothing at the start.
    ''' </summary>
    Dim DropDownBindings As New Collection
    ''' <summary>
    ''' This starts as False, so cell-value changes in the grid are not processed until something
    ''' sets it to True.
    ''' </summary>
    Private _ShouldProcessDGV1CellValueChange As Boolean
    ''' <summary>
    ''' The row and column numbers both start at 0, which is also the index of the first row and
    ''' first column.
    ''' </summary>
    Private _RightClickRowNumber As Integer
    Private _RightClickColumnNumber As Integer
    ''' <summary>
    ''' Both lists are declared without New, so each one is Nothing until it is assigned, and it
    ''' must be created before Add is called.
    ''' </summary>
    Private _SelectedCellRows As List(Of Integer)
    Private _AllowRightClickColumns As List(Of Integer)
    ''' <summary>
    ''' This starts as False until something sets it.
    ''' </summary>
    Private _MultiSelectActivated As Boolean
    Private _CurrentColumn As Integer
    ''' <summary>
    ''' This starts as MouseButtons.None, which has the value 0, until a mouse event stores the
    ''' button that was pressed.
    ''' </summary>
    Private e_Button As MouseButtons
End Class
