' Declares the column and state fields of a Windows Forms pipe-editing form, which is marked as
' designer-generated and inherits Form. The grid text-box columns cover pipe description, size,
' shape, thickness, material, invert, obvert, slope, projected invert, structure radius, run name,
' sort order and numbered previous and next pipe links. Beside them sit a reference to a
' run-selection form and a parts form, an AutoCAD ResultBuffer, public return-code and help-topic
' strings, and a pipe document interop reference. Private auto-properties hold the grid
' interaction state: right-click cell, selected rows, allowed right-click columns, multi-select
' and current column.
Imports System.Runtime.InteropServices
Imports System
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.DatabaseServices
Imports Newtonsoft.Json

Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPipeEdit6
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every column is declared WithEvents, so methods in this class can attach to column events
    ''' with Handles clauses on these field names.
    ''' </summary>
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
    ''' <summary>
    ''' Next-pipe column 4 is declared after column 11, but declaration order has no effect on the
    ''' grid. DataGridView takes display order from the Columns collection and each column's
    ''' DisplayIndex.
    ''' </summary>
    Friend WithEvents PipeEditNextPipe4DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeDiameterDropDownDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeHeightValueDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeWidthValueDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditPipeShapeTypeDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditStartStructRadiusDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndStructRadiusDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Public field, so code outside the form can assign or read the run-selection form instance
    ''' directly. It is Nothing until assigned.
    ''' </summary>
    Public Selectform As frmPipeEdit4SelectRun

    ''' <summary>
    ''' A ResultBuffer holds a sequence of AutoCAD TypedValue entries. Being Public, it can be
    ''' handed in or read back by the code that opens the form.
    ''' </summary>
    Public _SelectResultBuffer As ResultBuffer
    Private PartsForm As frmPipeEdit4SelectParts
    ''' <summary>
    ''' Public string with no initializer, so it is Nothing until set. Callers should handle that
    ''' before comparing it.
    ''' </summary>
    Public ReturnCode As String
    Public HelpTopic As String

    ''' <summary>
    ''' A class-level Dim is Private, and this Boolean starts False for each new form instance.
    ''' </summary>
    Dim IsInitializeCompleted As Boolean
    ''' <summary>
    ''' COM interop interface from the AECC pipe UI library. It stays Nothing until assigned, so
    ''' members must not be called on it before then.
    ''' </summary>
    Dim doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument

    ''' <summary>
    ''' Auto-property Boolean that defaults to False, so any check on it treats the initial state as
    ''' off.
    ''' </summary>
    Private Property ShouldProcessDGV1CellValueChange As Boolean
    ''' <summary>
    ''' Defaults to 0, which is also a valid DataGridView row index. An unset value cannot be told
    ''' apart from a right-click on the first row.
    ''' </summary>
    Private Property RightClickRowNumber As Integer
    Private Property RightClickColumnNumber As Integer
    ''' <summary>
    ''' This List auto-property has no initializer and starts as Nothing. A new List must be
    ''' assigned before Add or Contains is called on it.
    ''' </summary>
    Private Property SelectedCellRows As List(Of Integer)
    ''' <summary>
    ''' Also starts as Nothing, so a membership test on it needs an assigned list first.
    ''' </summary>
    Private Property AllowRightClickColumns As List(Of Integer)
    Private Property MultiSelectActivated As Boolean
    ''' <summary>
    ''' Integer that defaults to 0, the first column's index, until it is set.
    ''' </summary>
    Private Property CurrentColumn As Integer

End Class
