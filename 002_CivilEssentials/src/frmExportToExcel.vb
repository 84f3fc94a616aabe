' Declares the Windows Forms controls and the form-wide state of a partial form class that moves
' Civil 3D pipe network data to and from Excel. It holds the open Excel application, workbook,
' worksheet, template range and current row, plus the pipe network and part family being worked
' on. Pipe and manhole values are staged as strings, and each user-defined property slot is a
' group of text, row and name fields. A Win32 SendMessage declaration with list-view constants
' lets the form set item state directly through a list view's window handle. Because the class is
' partial, all its parts share these members, and the members keep their state between event
' handler calls.
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiPipe

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports System.Runtime.InteropServices

Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports ManagedMapApi
Imports System.Runtime.Remoting
Imports System.Environment

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls, and assigning a different control
    ''' instance moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents lblUpdateDescription As System.Windows.Forms.Label
    Friend WithEvents txtTemplateRow As System.Windows.Forms.TextBox
    Friend WithEvents lblTemplateRow As System.Windows.Forms.Label
    Friend WithEvents txtFamiliesColumn As System.Windows.Forms.TextBox
    Friend WithEvents txtFamiliesStartRow As System.Windows.Forms.TextBox
    Friend WithEvents lblFamily4 As System.Windows.Forms.Label
    Friend WithEvents lblFamily3 As System.Windows.Forms.Label
    Friend WithEvents lblFamily2 As System.Windows.Forms.Label
    Friend WithEvents lblFamly1 As System.Windows.Forms.Label
    Friend WithEvents cboWorkSheetNameFamilies As System.Windows.Forms.ComboBox
    Friend WithEvents chkExportListOfFamilies As System.Windows.Forms.CheckBox
    Friend WithEvents lblExportHintUpdateNoInsert As System.Windows.Forms.Label
    Friend WithEvents lblExportHintUpdateInsert As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkSkipFormulas As System.Windows.Forms.CheckBox
    Friend WithEvents cmdHelp1 As System.Windows.Forms.Button
    Friend WithEvents cmdHelp2 As System.Windows.Forms.Button
    Friend WithEvents cmdHelp3 As System.Windows.Forms.Button
    ''' <summary>
    ''' These three grid columns pair a column name with its Excel column letter and a free-text
    ''' note.
    ''' </summary>
    Friend WithEvents ColumnName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnLetter As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Note As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents ButtonImportToCivil3D As System.Windows.Forms.Button
    Friend WithEvents ButtonExportToExcel As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents CheckBoxIgnoreNullStructures As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxInsertEmptyLineBetweenRuns As System.Windows.Forms.CheckBox
    Friend WithEvents lstPipe As System.Windows.Forms.ListView
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblProxy As System.Windows.Forms.Label

#Region "Properties"

#Region "Top Level Data Declarations"
    Private MetricOrImperial As String
    Private PipeDoc As IAeccPipeDocument
    ''' <summary>
    ''' These are COM interop references to Excel objects, and the underlying Excel objects stay
    ''' referenced for as long as these fields point at them.
    ''' </summary>
    Private ExcelApplication As Excel.Application
    Private ExcelWorkBook As Excel.Workbook
    Private ExcelWorkSheet As Excel.Worksheet
    Private TemplateRange As Excel.Range
    ''' <summary>
    ''' This is an Integer and starts at 0, which is not a valid Excel row because worksheet rows
    ''' are numbered from 1, so it must be set before it is used as a row index.
    ''' </summary>
    Private CurrentExcelRow As Integer
    Private PipeIsLoaded As PipeImportExportProcessItems
    Private PipeNetwork As AeccPipeNetwork
    Private PipePartFamily As AeccPartFamily
    ''' <summary>
    ''' This starts as False until it is assigned.
    ''' </summary>
    Private FirstTimeExport As Boolean
#End Region

#Region "User Saved Selection Declarations"
    ''' <summary>
    ''' This is an auto-implemented property, so it is Nothing until it is set.
    ''' </summary>
    Public Property HelpTopic() As String

#Region "Pipe Data Declarations For Export"
    ''' <summary>
    ''' Every export value is kept as text, including numeric quantities such as length, slope,
    ''' diameter and flow rate.
    ''' </summary>
    Private txtNetworkName As String
    Private txtAlignName As String
    Private txtPipeName As String
    Private txtDescription As String
    Private txtLength As String
    Private txtSlope As String
    Private txtDiameter As String
    Private txtWidth As String
    Private txtHeight As String
    Private txtPartFamily As String
    Private txtThickness As String
    Private txtMaterial As String
    Private txtTotalArea As String
    Private txtCoefficent As String
    Private txtHGLUp As String
    Private txtHGLDown As String
    Private txtHandle As String
    Private txtBedding As String
    Private txtPPHA As String
    Private txtDeflectionAngle As String
    Private txtAreaName As String
    Private txtFlowRate As String
    'Required Pipe User Defined Property Data
    Private txtPipeUDP1 As String 'Collects entire string of "" & PropertySetName & "." & PropertyName from dialog form [String]
    Private intPipeUDP1Row As Integer 'Collects total row from dialog form [Integer]
    Private txtPipeUDP1Name As String 'Parses the variable txtPipeUDP1's value from just the PropertyName [String]
    ''' <summary>
    ''' Slots 2 to 4 repeat slot 1's pattern of full text, row and parsed name.
    ''' </summary>
    Private txtPipeUDP2 As String
    Private intPipeUDP2Row As Integer
    Private txtPipeUDP2Name As String
    Private txtPipeUDP3 As String
    Private intPipeUDP3Row As Integer
    Private txtPipeUDP3Name As String
    Private txtPipeUDP4 As String
    Private intPipeUDP4Row As Integer
    Private txtPipeUDP4Name As String
    'Optional Pipe User Defined Property Data
    Private txtPipeEGLUp As String
    ''' <summary>
    ''' The optional slots have only text and row fields, with no separate parsed-name field.
    ''' </summary>
    Private intPipeEGLUpRow As Integer
    Private txtPipeEGLDown As String
    Private intPipeEGLDownRow As Integer
    Private txtPipeMaxCover As String
    Private intPipeMaxCoverRow As Integer
    Private txtPipeMinCover As String
    Private intPipeMinCoverRow As Integer
    'Pipe run totals
    Private txtPipeUDPTotal1 As String 'Collects entire string of "" & PropertySetName & "." & PropertyName from dialog form [String]
    Private intPipeUDPTotal1Row As Integer 'Collects total row from dialog form [Integer]
    Private txtPipeUDPTotal1Name As String 'Parses the variable txtPipeUDPTotal1's value from just the PropertyName [String]
    ''' <summary>
    ''' Total slots 2 to 4 follow the same triple pattern as total slot 1 above.
    ''' </summary>
    Private txtPipeUDPTotal2 As String
    Private intPipeUDPTotal2Row As Integer
    Private txtPipeUDPTotal2Name As String
    Private txtPipeUDPTotal3 As String
    Private intPipeUDPTotal3Row As Integer
    Private txtPipeUDPTotal3Name As String
    Private txtPipeUDPTotal4 As String
    Private intPipeUDPTotal4Row As Integer
    Private txtPipeUDPTotal4Name As String
#End Region

#Region "Manhole Data Declarations For Export"
    ''' <summary>
    ''' The start and end invert strings stand on their own, outside the SM and EM groups below.
    ''' </summary>
    Private txtStartInvert As String
    Private txtEndInvert As String
    Private txtSMName As String
    Private txtSMDiameter As String
    Private txtSMRim As String
    Private txtSMSump As String
    'Required Manhole User Defined Property Data
    Private txtSMUDP1 As String 'Collects entire string of "" & PropertySetName & "." & PropertyName from dialog form [String]
    ''' <summary>
    ''' The SM group has name, diameter, rim, sump, four UDP texts, four rows and four total texts,
    ''' and the EM group below has the same shape.
    ''' </summary>
    Private txtSMUDP2 As String
    Private txtSMUDP3 As String
    Private txtSMUDP4 As String
    Private intSMUDP1row As Integer 'Collects total row from dialog form [Integer]
    Private intSMUDP2row As Integer
    Private intSMUDP3row As Integer
    Private intSMUDP4row As Integer
    'Manhole total declared data
    Private txtSMUDPTotal1 As String
    Private txtSMUDPTotal2 As String
    Private txtSMUDPTotal3 As String
    Private txtSMUDPTotal4 As String

    'End Manhole Variables and Properties
    Private txtMUDP1name As String
    Private txtMUDP2name As String
    Private txtMUDP3name As String
    Private txtMUDP4name As String
    Private txtMUDPTotal1name As String
    Private txtMUDPTotal2name As String
    Private txtMUDPTotal3name As String
    Private txtMUDPTotal4name As String
    Private intMUDPTotal1row As Integer
    Private intMUDPTotal2row As Integer
    Private intMUDPTotal3row As Integer
    Private intMUDPTotal4row As Integer

    ''' <summary>
    ''' This is Nothing until a list is created, so calling Add before the list exists throws a
    ''' NullReferenceException.
    ''' </summary>
    Private updTotalValuesList As List(Of UDPTotals)

    'End Pipe Run Variables and Properties
    Private currentPipeRunName As String

    ''' <summary>
    ''' This mirrors the SM group one field for one field, so any change to one group's layout needs
    ''' the same change in the other.
    ''' </summary>
    Private txtEMName As String
    Private txtEMDiameter As String
    Private txtEMRim As String
    Private txtEMSump As String
    Private txtEMUDP1 As String 'Collects entire string of "" & PropertySetName & "." & PropertyName from dialog form [String]
    Private txtEMUDP2 As String
    Private txtEMUDP3 As String
    Private txtEMUDP4 As String
    Private intEMUDP1row As Integer 'Collects total row from dialog form [Integer]
    Private intEMUDP2row As Integer
    Private intEMUDP3row As Integer
    Private intEMUDP4row As Integer
    Private txtEMUDPTotal1 As String
    Private txtEMUDPTotal2 As String
    Private txtEMUDPTotal3 As String
    Private txtEMUDPTotal4 As String

#End Region

#End Region

#Region "New User Saved Selection Declarations"

#End Region

#Region "Pipe Selection"
    ''' <summary>
    ''' This is a Public field, so code outside the form can read and replace it.
    ''' </summary>
    Public PipeNtwrkPartValues As PipeNetworkPartValues
    ''' <summary>
    ''' These lists start as Nothing and must be created before items are added.
    ''' </summary>
    Private PipeNames As List(Of String)
    Private CurrentPipeNetwork As AeccPipeNetwork
    Private SelectedPipesList As List(Of PipeRunPipe)
#End Region

#Region "Part Size Replacements"
    ''' <summary>
    ''' This defaults to False, and both lists below are Nothing until they are assigned.
    ''' </summary>
    Private HasPartFamiliesBeenExportedAlready As Boolean
    Private PipeSizeReplacements As List(Of SavedPartSizeItem)
    Private TempSortOrder As Integer
#End Region

#End Region

#Region "ceSelectPipe Object"
#End Region

#Region "Constants & Variables"
    Public ShouldMakeLarge As Boolean
    ''' <summary>
    ''' This is a Public field and stays Nothing until a list is assigned.
    ''' </summary>
    Public LastPipesInRun As List(Of PipeRunPipe)

    ''' <summary>
    ''' LVIF_STATE tells the list view that the item's state and stateMask members carry the change.
    ''' LVIS_STATEIMAGEMASK selects bits 12 to 15, which hold the state image index. With
    ''' checkboxes, index 2 (checked) is written as 2 shifted left 12, which is &amp;H2000.
    ''' </summary>
    Private Const LVIF_STATE As Integer = &H8
    Private Const LVIS_STATEIMAGEMASK As Integer = &HF000
    Private Const LVM_FIRST As Integer = &H1000
    ''' <summary>
    ''' This evaluates to &amp;H1000 + 76, which is &amp;H104C (4172).
    ''' </summary>
    Private Const LVM_SETITEM As Integer = LVM_FIRST + 76
    ''' <summary>
    ''' Declare Auto binds to the ANSI or Unicode SendMessage export depending on the platform.
    ''' Because lParam is passed ByRef, the LVITEM structure is marshalled as a pointer, so the list
    ''' view reads the fields the caller filled in.
    ''' </summary>
    Private Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByRef lParam As LVITEM) As IntPtr

    'New for 2020 Update:
    Public Property ShouldHideCheckBox As Boolean

#End Region
End Class
