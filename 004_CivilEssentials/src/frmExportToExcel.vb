Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class frmExportToExcel

    Private MetricOrImperial As String

    Private PipeDoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument

    ''' <summary>
    ''' Excel interop COM object. The Excel process stays running while references to it, its
    ''' workbook, worksheet or ranges are still held.
    ''' </summary>
    Private ExcelApplication As Microsoft.Office.Interop.Excel.Application

    Private ExcelWorkBook As Microsoft.Office.Interop.Excel.Workbook
    Private ExcelWorkSheet As Microsoft.Office.Interop.Excel.Worksheet
    Private TemplateRange As Microsoft.Office.Interop.Excel.Range
    Private CurrentExcelRow As Integer
    Private PipeIsLoaded As PipeImportExportProcessItems
    Private PipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork 'Storage pipe network object
    Private PipePartFamily As Autodesk.AECC.Interop.Pipe.AeccPartFamily
    Private FirstTimeExport As Boolean  'Test to see if we need to add in a new family (because we haven't yet).

    Private _HelpTopic As String

    'Pipe File Properties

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
    Private txtPipeUDP1 As String
    Private intPipeUDP1Row As Integer  'storage location for UDP1 excel row so you don't have to search for it again.
    Private txtPipeUDP1Name As String
    Private txtPipeUDP2 As String
    Private intPipeUDP2Row As Integer  'storage location for UDP2 excel row so you don't have to search for it again.
    Private txtPipeUDP2Name As String
    Private txtPipeUDP3 As String
    Private intPipeUDP3Row As Integer  'storage location for UDP3 excel row so you don't have to search for it again.
    Private txtPipeUDP3Name As String
    Private txtPipeUDP4 As String
    Private intPipeUDP4Row As Integer  'storage location for UDP4 excel row so you don't have to search for it again.
    Private txtPipeUDP4Name As String
    Private txtPipeEGLUp As String
    Private intPipeEGLUpRow As Integer  'storage location for EGL up excel row so you don't have to search for it again.
    Private txtPipeEGLDown As String
    Private intPipeEGLDownRow As Integer  'storage location for EGL down excel row so you don't have to search for it again.
    Private txtPipeMaxCover As String
    Private intPipeMaxCoverRow As Integer
    Private txtPipeMinCover As String
    Private intPipeMinCoverRow As Integer

    'Pipe Totals
    Private txtPipeUDPTotal1 As String
    Private intPipeUDPTotal1Row As Integer  'storage location for UDP1 excel row so you don't have to search for it again.
    Private txtPipeUDPTotal1Name As String
    Private txtPipeUDPTotal2 As String
    Private intPipeUDPTotal2Row As Integer  'storage location for UDP2 excel row so you don't have to search for it again.
    Private txtPipeUDPTotal2Name As String
    Private txtPipeUDPTotal3 As String
    Private intPipeUDPTotal3Row As Integer  'storage location for UDP3 excel row so you don't have to search for it again.
    Private txtPipeUDPTotal3Name As String
    Private txtPipeUDPTotal4 As String
    Private intPipeUDPTotal4Row As Integer  'storage location for UDP4 excel row so you don't have to search for it again.
    Private txtPipeUDPTotal4Name As String

    Private txtStartInvert As String     'for storing pipe start invert data
    Private txtEndInvert As String   'for storing pipe end invert data

    Private txtSMName As String   'for storing start manhole name data
    Private txtSMDiameter As String   'for storing start manhole diameter data
    Private txtSMRim As String   'for storing start manhole rim data
    Private txtSMSump As String   'for storing start manhole sump data

    'Start Manhole UDP's
    Private txtSMUDP1 As String   'for storing start manhole UDP1 data
    Private txtSMUDP2 As String   'for storing start manhole UDP2 data
    Private txtSMUDP3 As String   'for storing start manhole UDP3 data
    Private txtSMUDP4 As String   'for storing start manhole UDP4 data
    Private intSMUDP1row As Integer
    Private intSMUDP2row As Integer
    Private intSMUDP3row As Integer
    Private intSMUDP4row As Integer

    'Start Manhole UDP Totals
    Private txtSMUDPTotal1 As String   'for storing start manhole UDP1 data
    Private txtSMUDPTotal2 As String   'for storing start manhole UDP2 data
    Private txtSMUDPTotal3 As String   'for storing start manhole UDP3 data
    Private txtSMUDPTotal4 As String   'for storing start manhole UDP4 data

    Private txtMUDP1name As String   'for storing start manhole UDP1 data location
    Private txtMUDP2name As String   'for storing start manhole UDP2 data location
    Private txtMUDP3name As String   'for storing start manhole UDP3 data location
    Private txtMUDP4name As String   'for storing start manhole UDP4 data location
    Private txtMUDPTotal1name As String   'for storing start manhole UDP1 data location
    Private txtMUDPTotal2name As String   'for storing start manhole UDP2 data location
    Private txtMUDPTotal3name As String   'for storing start manhole UDP3 data location
    Private txtMUDPTotal4name As String   'for storing start manhole UDP4 data location

    Private intMUDPTotal1row As Integer
    Private intMUDPTotal2row As Integer
    Private intMUDPTotal3row As Integer
    Private intMUDPTotal4row As Integer

    Private updTotalValuesList As List(Of UDPTotals)

    Private currentPipeRunName As String



    'End Manhole
    Private txtEMName As String   'for storing end manhole name data
    Private txtEMDiameter As String   'for storing end manhole diameter data
    Private txtEMRim As String   'for storing end manhole rim data
    Private txtEMSump As String   'for storing end manhole sump data

    'End Manhole UDP's
    Private txtEMUDP1 As String   'for storing end manhole UDP1 data
    Private txtEMUDP2 As String   'for storing end manhole UDP2 data
    Private txtEMUDP3 As String   'for storing end manhole UDP3 data
    Private txtEMUDP4 As String   'for storing end manhole UDP4 data

    Private intEMUDP1row As Integer
    Private intEMUDP2row As Integer
    Private intEMUDP3row As Integer
    Private intEMUDP4row As Integer

    Private txtEMUDPTotal1 As String   'for storing end manhole UDP1 data
    Private txtEMUDPTotal2 As String   'for storing end manhole UDP2 data
    Private txtEMUDPTotal3 As String   'for storing end manhole UDP3 data
    Private txtEMUDPTotal4 As String   'for storing end manhole UDP4 data

    Public PipeNtwrkPartValues As PipeNetworkPartValues
    Private PipeNames As List(Of String)
    Private CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
    Private SelectedPipesList As List(Of PipeRunPipe)
    Private HasPartFamiliesBeenExportedAlready As Boolean
    Private PipeSizeReplacements As List(Of SavedPartSizeItem)
    Private TempSortOrder As Integer
    Public ShouldMakeLarge As Boolean
    Public LastPipesInRun As List(Of PipeRunPipe)


    ''' <summary>
    ''' Declared Auto, so on Windows the Unicode entry point is used and pszText is marshalled as
    ''' UTF-16. The message constants (frmExportToExcel.PipeListAndSavedRuns.vb) must therefore be the wide-character ones. lParam is
    ''' ByRef so the control receives a pointer to the structure, not a copy of its fields.
    ''' </summary>
    Private Declare Auto Function SendMessage Lib "user32.dll" _
        (ByVal hWnd As IntPtr, _
         ByVal Msg As Integer, _
         ByVal wParam As IntPtr, _
         ByRef lParam As LVITEM) As IntPtr



End Class
