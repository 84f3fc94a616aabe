' Exports pipes from a pipe network into an Excel worksheet, one row per pipe per call.
' ExportASinglePipe_Step2 uses the mode chosen in cboExportProcess to pick a target row. It can
' first insert a blank row and copy a template row into it. It then writes pipe values, start and
' end structure values, running UDP totals and catchment area figures into the columns that the
' form's column fields name. The calls share form-level state: ExcelWorkSheet and TemplateRange
' must be set before the first call, and CurrentExcelRow is the row cursor that the sequential
' modes advance after each pipe. WriteStartManholeTotalUDP adds a structure's UDP values into a
' totals object that it shares by reference with the caller.
Imports CivilEssentials
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Excel = Microsoft.Office.Interop.Excel
Namespace Global.JaldeTia
Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The selected index picks one of five export modes, 0 to 4. Each mode decides whether a row
    ''' is inserted, whether the template is copied, and which row receives the values.
    ''' </summary>
    Friend WithEvents cboExportProcess As ComboBox
    ''' <summary>
    ''' Its text is only tested with Check_Numeric here. The template is copied only when that test
    ''' passes.
    ''' </summary>
    Friend WithEvents txtTemplateRow As TextBox

    ''' <summary>
    ''' The value "imperial" selects the imperial area factor. Any other value, including an empty
    ''' one, is treated as metric.
    ''' </summary>
    Dim MetricOrImperial As String
    Dim ExcelWorkSheet As Excel.Worksheet
    ''' <summary>
    ''' Copied over a freshly inserted row before any values are written, so the written values
    ''' replace the template's cell contents.
    ''' </summary>
    Dim TemplateRange As Excel.Range
    ''' <summary>
    ''' Row cursor for modes 0, 1, 2 and 4. It is incremented at the end of every call in those
    ''' modes, so consecutive pipes land on consecutive rows.
    ''' </summary>
    Dim CurrentExcelRow As Integer
    ''' <summary>
    ''' Its name is written to the network column of every exported pipe, so it must be set before
    ''' the first export.
    ''' </summary>
    Dim PipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
    ''' <summary>
    ''' The txt fields from here on hold the column part of a cell address, and the row number is
    ''' appended to it. For example, "C" with row 12 gives "C12". A column is written only when
    ''' Check_Column returns True for its field.
    ''' </summary>
    Dim txtNetworkName As String
    Dim txtAlignName As String
    Dim txtPipeName As String
    Dim txtDescription As String
    Dim txtLength As String
    Dim txtSlope As String
    Dim txtDiameter As String
    Dim txtWidth As String
    Dim txtHeight As String
    Dim txtPartFamily As String
    Dim txtThickness As String
    Dim txtTotalArea As String
    Dim txtCoefficent As String
    Dim txtHGLUp As String
    Dim txtHGLDown As String
    Dim txtHandle As String
    Dim txtBedding As String
    Dim txtPPHA As String
    Dim txtDeflectionAngle As String
    Dim txtAreaName As String
    Dim txtFlowRate As String
    ''' <summary>
    ''' Pipe UDP value columns come paired with a property name field. An empty name skips that
    ''' column even when the column itself is valid.
    ''' </summary>
    Dim txtPipeUDP1 As String
    Dim txtPipeUDP1Name As String
    Dim txtPipeUDP2 As String
    Dim txtPipeUDP2Name As String
    Dim txtPipeUDP3 As String
    Dim txtPipeUDP3Name As String
    Dim txtPipeUDP4 As String
    Dim txtPipeUDP4Name As String
    Dim txtPipeEGLUp As String
    Dim txtPipeEGLDown As String
    Dim txtPipeMaxCover As String
    Dim txtPipeMinCover As String
    ''' <summary>
    ''' Total columns write the UDP total returned for the pipe's high structure plus the pipe's own
    ''' value of the named property.
    ''' </summary>
    Dim txtPipeUDPTotal1 As String
    Dim txtPipeUDPTotal1Name As String
    Dim txtPipeUDPTotal2 As String
    Dim txtPipeUDPTotal2Name As String
    Dim txtPipeUDPTotal3 As String
    Dim txtPipeUDPTotal3Name As String
    Dim txtPipeUDPTotal4 As String
    Dim txtPipeUDPTotal4Name As String
    Dim txtStartInvert As String
    Dim txtEndInvert As String
    Dim txtSMName As String
    Dim txtSMDiameter As String
    Dim txtSMRim As String
    Dim txtSMSump As String
    ''' <summary>
    ''' Start and end structure UDP columns both read their property names from the shared
    ''' txtMUDP1name to txtMUDP4name fields.
    ''' </summary>
    Dim txtSMUDP1 As String
    Dim txtSMUDP2 As String
    Dim txtSMUDP3 As String
    Dim txtSMUDP4 As String
    Dim txtSMUDPTotal1 As String
    Dim txtSMUDPTotal2 As String
    Dim txtSMUDPTotal3 As String
    Dim txtSMUDPTotal4 As String
    Dim txtMUDP1name As String
    Dim txtMUDP2name As String
    Dim txtMUDP3name As String
    Dim txtMUDP4name As String
    ''' <summary>
    ''' End-structure columns mirror the start-structure ones, using the same UDP property names.
    ''' </summary>
    Dim txtEMName As String
    Dim txtEMDiameter As String
    Dim txtEMRim As String
    Dim txtEMSump As String
    Dim txtEMUDP1 As String
    Dim txtEMUDP2 As String
    Dim txtEMUDP3 As String
    Dim txtEMUDP4 As String
    '---------------------------------------------------------
    '---------------------------------------------------------
    '---------------------------------------------------------
    Private Sub ExportASinglePipe_Step2(ByVal currentpipe As PipeImportExportItem, ByVal shouldAddEmptyRow As Boolean, ByVal listOfPipesSelected As List(Of PipeRunPipe))
        Dim PipeDiameter As Double
        Dim PipeDiameterConverted As Double
        Dim PipeHeight As Double
        Dim PipeHeightConverted As Double
        Dim txtPipeUnit As String
        Dim PipeRectangularOrCircular As String = "circular"
        Dim curstructure As Autodesk.AECC.Interop.Pipe.AeccStructure
        Dim curstructure2 As Autodesk.AECC.Interop.Pipe.AeccStructure
        Dim objrange As Excel.Range
        Dim DataToPutIn As String
        Dim y As Integer
        Dim userdpfrompartcatalog As Autodesk.AECC.Interop.Pipe.AeccPartDataField
        ' A value of -1 means no row is inserted. Otherwise a blank row is inserted at this row
        ' number.
        Dim StartRowToDelete As Integer = -1
        ' The row that receives every cell value and, where needed, the template copy.
        Dim EndRowToCopyTemplate As Integer = -1
        Dim DoTemplateRow As Boolean = False
        Dim PipeFoundInExcel As Boolean = False
        Dim PipeFoundInExcelRow As Integer = -1

        '=====================================================
        'so deleting then adding, its one run only!! haha
        'no need for currentexcelrow, because i am only doing it once
        '=====================================================
        If cboExportProcess.SelectedIndex = 0 Then
            StartRowToDelete = CurrentExcelRow
            EndRowToCopyTemplate = CurrentExcelRow
            DoTemplateRow = False
        End If
        ' Mode 1 is the same as mode 0 but copies the template row into the inserted row first.
        If cboExportProcess.SelectedIndex = 1 Then
            StartRowToDelete = CurrentExcelRow
            EndRowToCopyTemplate = CurrentExcelRow
            DoTemplateRow = True
        End If
        '=====================================================
        'now deleting then adding single row
        '-----------------------------------------------------
        'Next/Previous
        '=====================================================
        If cboExportProcess.SelectedIndex = 2 Then
            StartRowToDelete = -1
            EndRowToCopyTemplate = CurrentExcelRow
            DoTemplateRow = False
        End If
        ' Modes 3 and 4 locate the row by pipe name through FindAPipeinExcel's ByRef row argument.
        ' When the pipe is not found and shouldAddEmptyRow is set, the row moves one further down.
        If cboExportProcess.SelectedIndex = 3 Or cboExportProcess.SelectedIndex = 4 Then
            PipeFoundInExcel = FindAPipeinExcel(currentpipe.Name, PipeFoundInExcelRow)
            If (Not PipeFoundInExcel) And shouldAddEmptyRow Then
                PipeFoundInExcelRow = PipeFoundInExcelRow + 1
            End If
        End If
        'only update data on this row
        '=====================================================
        'findpipe
        '-----------------------------------------------------
        If cboExportProcess.SelectedIndex = 3 Then
            If PipeFoundInExcel = False Then
                'no update ~~ DONE
                Exit Sub
            Else
                StartRowToDelete = -1
                EndRowToCopyTemplate = PipeFoundInExcelRow
                DoTemplateRow = False
            End If
        End If
        ' Mode 4 updates a matched row in place. An unmatched pipe gets a new row with the
        ' template at the located row.
        If cboExportProcess.SelectedIndex = 4 Then
            If PipeFoundInExcel = False Then
                '-----------------------------------------------------
                'if pipe found in excel is false
                'so have to decide if we have to add an empty row for it on the sheet.
                StartRowToDelete = PipeFoundInExcelRow
                EndRowToCopyTemplate = PipeFoundInExcelRow
                DoTemplateRow = True

            Else

                StartRowToDelete = -1

                EndRowToCopyTemplate = PipeFoundInExcelRow
                DoTemplateRow = False

            End If

        End If
        'insert an empty row where the pipe goes
        If StartRowToDelete >= 0 Then
            objrange = ExcelWorkSheet.Rows(StartRowToDelete)
            objrange.Insert(Shift:=Excel.XlInsertShiftDirection.xlShiftDown)
        End If

        'START copying template row
        '19_01_16 start coping template row
        If DoTemplateRow = True And EndRowToCopyTemplate >= 0 Then
            If Check_Numeric(txtTemplateRow.Text) Then
                objrange = ExcelWorkSheet.Rows(EndRowToCopyTemplate)
                TemplateRange.Copy(objrange)
            End If
        End If
        'END copying template row
        '19_01_16 end coping template row

        For y = 0 To currentpipe.ExportPipeGroup.Item(0).pipeAeccObj.PartDataRecord.Count - 1 'loops rows
            'partdatarecord represents properties located in the catalog
            'sets variable userdpfrompartcatalog to current value qued
            userdpfrompartcatalog = currentpipe.ExportPipeGroup.Item(0).pipeAeccObj.PartDataRecord.Item(y)

            ' Context 401 marks a circular pipe. Contexts 402 and 403 mark a rectangular pipe. The
            ' catalog units of the matching field select the conversion used below.
            If userdpfrompartcatalog.Context = 401 Then
                txtPipeUnit = userdpfrompartcatalog.Units
                PipeRectangularOrCircular = "circular"
            End If
            If userdpfrompartcatalog.Context = 402 Or userdpfrompartcatalog.Context = 403 Then
                txtPipeUnit = userdpfrompartcatalog.Units
                PipeRectangularOrCircular = "rectangular"
            End If

        Next y '

        'rewriting these variables back in to the cells in excel
        If Check_Column(txtNetworkName) Then

            DataToPutIn = txtNetworkName & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, PipeNetwork.Name)
        End If

        If Check_Column(txtAlignName) Then
            DataToPutIn = txtAlignName & EndRowToCopyTemplate
            'properties set to compare
            If currentpipe.ExportPipeGroup.Item(0).pipeAeccObj.Alignment IsNot Nothing Then

                SetExcelCell(DataToPutIn, currentpipe.ExportPipeGroup.Item(0).pipeAeccObj.Alignment.Name)
            End If
        End If

        If Check_Column(txtPipeName) Then
            DataToPutIn = txtPipeName & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, currentpipe.Name)
        End If

        If Check_Column(txtDescription) Then
            DataToPutIn = txtDescription & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, currentpipe.ExportPipeGroup.Item(0).pipeAeccObj.Description)
        End If
        If Check_Column(txtLength) Then
            DataToPutIn = txtLength & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, currentpipe.Length2D.ToString)
        End If
        If Check_Column(txtSlope) Then
            DataToPutIn = txtSlope & EndRowToCopyTemplate
            ' The slope goes through SetExcelCellPercent, unlike the other values.
            SetExcelCellPercent(DataToPutIn, currentpipe.Slope.ToString)
        End If

        ' Rectangular pipes fill the width and height columns, while circular pipes fill only the
        ' diameter column. With unit "mm", a stored 0.45 becomes 450. With unit "inch", a stored
        ' 1.5 becomes 18.
        If PipeRectangularOrCircular = "rectangular" Then
            If Check_Column(txtWidth) Then
                DataToPutIn = txtWidth & EndRowToCopyTemplate
                PipeDiameter = currentpipe.InnerDiameterOrWidth
                If txtPipeUnit = "mm" Then PipeDiameterConverted = PipeDiameter * 1000
                If txtPipeUnit = "inch" Then PipeDiameterConverted = PipeDiameter * 12
                SetExcelCell(DataToPutIn, PipeDiameterConverted.ToString)
            End If

            If Check_Column(txtHeight) Then
                DataToPutIn = txtHeight & EndRowToCopyTemplate

                PipeHeight = currentpipe.InnerHeight
                If txtPipeUnit = "mm" Then PipeHeightConverted = PipeHeight * 1000
                If txtPipeUnit = "inch" Then PipeHeightConverted = PipeHeight * 12
                SetExcelCell(DataToPutIn, PipeHeightConverted.ToString)


            End If
        Else
            If Check_Column(txtDiameter) Then
                DataToPutIn = txtDiameter & EndRowToCopyTemplate
                PipeDiameter = currentpipe.InnerDiameterOrWidth
                If txtPipeUnit = "mm" Then PipeDiameterConverted = PipeDiameter * 1000
                If txtPipeUnit = "inch" Then PipeDiameterConverted = PipeDiameter * 12
                SetExcelCell(DataToPutIn, PipeDiameterConverted.ToString)
            End If
        End If
        If Check_Column(txtPartFamily) Then
            DataToPutIn = txtPartFamily & EndRowToCopyTemplate
            ' Taken from the part family of the export item, not from the catalog record scanned
            ' above.
            SetExcelCell(DataToPutIn, currentpipe.PartFamily.Name)
        End If

        If Check_Column(txtThickness) Then
            DataToPutIn = txtThickness & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, currentpipe.WallThickness.ToString)
        End If

        If Check_Column(txtStartInvert) Then
            DataToPutIn = txtStartInvert & EndRowToCopyTemplate
            ' The offset is half the inner height for a rectangular pipe and half the inner
            ' diameter otherwise. It is in drawing units, not converted. For example, a centre
            ' Z of 100.45 with a 0.3 diameter gives 100.30.
            SetExcelCell(DataToPutIn, (currentpipe.StartPoint.Z - (If(PipeRectangularOrCircular = "rectangular", currentpipe.InnerHeight, currentpipe.InnerDiameterOrWidth) / 2)).ToString)
        End If

        If Check_Column(txtEndInvert) Then
            DataToPutIn = txtEndInvert & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, (currentpipe.EndPoint.Z - (If(PipeRectangularOrCircular = "rectangular", currentpipe.InnerHeight, currentpipe.InnerDiameterOrWidth) / 2)).ToString)
        End If

        If Check_Column(txtHGLUp) Then
            DataToPutIn = txtHGLUp & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, currentpipe.HGLUp.ToString)
        End If

        If Check_Column(txtHGLDown) Then
            DataToPutIn = txtHGLDown & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, currentpipe.HGLDown.ToString)
        End If

        If Check_Column(txtPipeEGLUp) Then
            DataToPutIn = txtPipeEGLUp & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, currentpipe.EGLUp.ToString)
        End If

        If Check_Column(txtPipeEGLDown) Then
            DataToPutIn = txtPipeEGLDown & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, currentpipe.EGLDown.ToString)
        End If

        If Check_Column(txtHandle) Then
            DataToPutIn = txtHandle & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, currentpipe.Handle.ToString)
        End If

        If Check_Column(txtBedding) Then
            DataToPutIn = txtBedding & EndRowToCopyTemplate
            ' Bedding and flow rate are passed to SetExcelCell as they come, without ToString.
            SetExcelCell(DataToPutIn, currentpipe.Bedding)
        End If

        If Check_Column(txtFlowRate) Then
            DataToPutIn = txtFlowRate & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, currentpipe.FlowRate)
        End If

        If Check_Column(txtDeflectionAngle) Then
            DataToPutIn = txtDeflectionAngle & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, currentpipe.DeflectionAngle.ToString)
        End If

        If Check_Column(txtPipeUDP1) And (txtPipeUDP1Name <> "") Then
            DataToPutIn = txtPipeUDP1 & EndRowToCopyTemplate
            ' The second argument to GetUDP is True for every pipe UDP read in this method.
            SetExcelCell(DataToPutIn, currentpipe.GetUDP(txtPipeUDP1Name, True))
        End If

        If Check_Column(txtPipeUDP2) And (txtPipeUDP2Name <> "") Then
            DataToPutIn = txtPipeUDP2 & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, currentpipe.GetUDP(txtPipeUDP2Name, True))
        End If

        If Check_Column(txtPipeUDP3) And (txtPipeUDP3Name <> "") Then
            DataToPutIn = txtPipeUDP3 & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, currentpipe.GetUDP(txtPipeUDP3Name, True))
        End If

        If Check_Column(txtPipeUDP4) And (txtPipeUDP4Name <> "") Then
            DataToPutIn = txtPipeUDP4 & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, currentpipe.GetUDP(txtPipeUDP4Name, True))
        End If

        If Check_Column(txtPipeMinCover) Then
            DataToPutIn = txtPipeMinCover & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, currentpipe.MinCover.ToString)
        End If

        If Check_Column(txtPipeMaxCover) Then
            DataToPutIn = txtPipeMaxCover & EndRowToCopyTemplate
            SetExcelCell(DataToPutIn, currentpipe.MaxCover.ToString)
        End If

        Dim TotalUDPForPipe As New UDPTotals

        Dim HighStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
        ' The high structure is fetched once and used twice: for the totals lookup, and to decide
        ' the order of the structure total writes below.
        HighStructure = currentpipe.GetHighStructure
        ' Replaces the object created on the line above. Each total written below is this returned
        ' total plus the pipe's own value. For example, a returned 12.5 plus a pipe value of 2.5
        ' writes 15.
        TotalUDPForPipe = GetFlowsToCurrentPipeHighStructure(currentpipe, listOfPipesSelected, HighStructure)

        If Check_Column(txtPipeUDPTotal1) And (txtPipeUDPTotal1Name <> "") Then
            DataToPutIn = txtPipeUDPTotal1 & EndRowToCopyTemplate
            ' The increment stays in TotalUDPForPipe, so the structure totals written later start
            ' from this already-increased pipe total.
            TotalUDPForPipe.UDPTotalPipeUDPValue1 += currentpipe.GetUDP(txtPipeUDPTotal1Name, True).ToDouble()
            SetExcelCell(DataToPutIn, TotalUDPForPipe.UDPTotalPipeUDPValue1.ToString)
        End If

        If Check_Column(txtPipeUDPTotal2) And (txtPipeUDPTotal2Name <> "") Then
            DataToPutIn = txtPipeUDPTotal2 & EndRowToCopyTemplate
            TotalUDPForPipe.UDPTotalPipeUDPValue2 += currentpipe.GetUDP(txtPipeUDPTotal2Name, True).ToDouble()
            SetExcelCell(DataToPutIn, TotalUDPForPipe.UDPTotalPipeUDPValue2.ToString)
        End If

        If Check_Column(txtPipeUDPTotal3) And (txtPipeUDPTotal3Name <> "") Then
            DataToPutIn = txtPipeUDPTotal3 & EndRowToCopyTemplate
            TotalUDPForPipe.UDPTotalPipeUDPValue3 += currentpipe.GetUDP(txtPipeUDPTotal3Name, True).ToDouble()
            SetExcelCell(DataToPutIn, TotalUDPForPipe.UDPTotalPipeUDPValue3.ToString)
        End If

        If Check_Column(txtPipeUDPTotal4) And (txtPipeUDPTotal4Name <> "") Then
            DataToPutIn = txtPipeUDPTotal4 & EndRowToCopyTemplate
            TotalUDPForPipe.UDPTotalPipeUDPValue4 += currentpipe.GetUDP(txtPipeUDPTotal4Name, True).ToDouble()
            SetExcelCell(DataToPutIn, TotalUDPForPipe.UDPTotalPipeUDPValue4.ToString)
        End If

        ' Every start-structure column is skipped when the pipe has no start structure. The same
        ' applies to the end structure below.
        curstructure = currentpipe.StartStructure
        If Not curstructure Is Nothing Then

            If Check_Column(txtSMName) Then
                DataToPutIn = txtSMName & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, curstructure.Name)
            End If

            If Check_Column(txtSMDiameter) Then
                DataToPutIn = txtSMDiameter & EndRowToCopyTemplate
                ' The structure diameter is written as returned, with no unit conversion, unlike
                ' the pipe diameter.
                SetExcelCell(DataToPutIn, curstructure.StructureInnerDiameterOrWidth)
            End If

            If Check_Column(txtSMRim) Then
                DataToPutIn = txtSMRim & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, curstructure.RimElevation.ToString)
            End If

            If Check_Column(txtSMSump) Then
                DataToPutIn = txtSMSump & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, curstructure.SumpDepth.ToString)
            End If


            If Check_Column(txtSMUDP1) And (txtMUDP1name <> "") Then
                DataToPutIn = txtSMUDP1 & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, curstructure.GetUdpProperty(txtMUDP1name))
            End If

            If Check_Column(txtSMUDP2) And (txtMUDP2name <> "") Then
                DataToPutIn = txtSMUDP2 & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, curstructure.GetUdpProperty(txtMUDP2name))
            End If

            If Check_Column(txtSMUDP3) And (txtMUDP3name <> "") Then
                DataToPutIn = txtSMUDP3 & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, curstructure.GetUdpProperty(txtMUDP3name))
            End If

            If Check_Column(txtSMUDP4) And (txtMUDP4name <> "") Then
                DataToPutIn = txtSMUDP4 & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, curstructure.GetUdpProperty(txtMUDP4name))
            End If

        End If

        curstructure2 = currentpipe.EndStructure

        If Not curstructure2 Is Nothing Then

            If Check_Column(txtEMName) Then
                DataToPutIn = txtEMName & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, curstructure2.Name)

            End If

            If Check_Column(txtEMDiameter) Then
                DataToPutIn = txtEMDiameter & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, curstructure2.StructureInnerDiameterOrWidth)
            End If

            If Check_Column(txtEMRim) Then
                DataToPutIn = txtEMRim & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, curstructure2.RimElevation.ToString)
            End If

            If Check_Column(txtEMSump) Then
                DataToPutIn = txtEMSump & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, curstructure2.SumpDepth.ToString)
            End If


            If Check_Column(txtEMUDP1) And (txtMUDP1name <> "") Then
                DataToPutIn = txtEMUDP1 & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, curstructure2.GetUdpProperty(txtMUDP1name))
            End If

            If Check_Column(txtEMUDP2) And (txtMUDP2name <> "") Then
                DataToPutIn = txtEMUDP2 & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, curstructure2.GetUdpProperty(txtMUDP2name))
            End If


            If Check_Column(txtEMUDP3) And (txtMUDP3name <> "") Then
                DataToPutIn = txtEMUDP3 & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, curstructure2.GetUdpProperty(txtMUDP3name))
            End If

            If Check_Column(txtEMUDP4) And (txtMUDP4name <> "") Then
                DataToPutIn = txtEMUDP4 & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, curstructure2.GetUdpProperty(txtMUDP4name))
            End If


        End If

        '=====================================================
        'max high structure this gets called twice but  i will not change it because it willl get distracting trying to figure out what it does then i will  not write any more code till next month
        '-----------------------------------------------------
        If curstructure Is HighStructure Then
            WriteStartManholeTotalUDP(curstructure, EndRowToCopyTemplate, HighStructure, TotalUDPForPipe)
            WriteEndManholeTotalUDP(curstructure2, EndRowToCopyTemplate, HighStructure, TotalUDPForPipe)
        Else
            WriteEndManholeTotalUDP(curstructure2, EndRowToCopyTemplate, HighStructure, TotalUDPForPipe)
            WriteStartManholeTotalUDP(curstructure, EndRowToCopyTemplate, HighStructure, TotalUDPForPipe)
        End If

        Dim factor As Double

        ' The factor scales each polyline area before it is summed and before coefficients are
        ' weighted by it.
        If MetricOrImperial = "imperial" Then
            factor = 2.2956E-05
        Else
            factor = 0.0001 'Metric
        End If

        '4/12/19
        Dim xData As Object
        Dim xDataValue As Object
        Dim xDataArray As Object()
        Dim drawingobject As ObjectId
        Dim AreaFromPline As Double
        Dim totalAreaFromPline As Double
        Dim totalCoeff As Double
        Dim totalPeople As Double
        Dim totalPpha As Double
        Dim AreaNames As String
        Dim CoeffAndPeople As New PipeImportExportOptionalValues
        ' Reads the LDS_PIPE extended data of the first pipe in the export group. The value array
        ' holds handle and second-argument pairs at indexes 1 and 2, 3 and 4, and so on, up to 9
        ' and 10.
        currentpipe.ExportPipeGroup(0).pipeAeccObj.GetXData("LDS_PIPE", xData, xDataValue)
        'now to get areas and name

        'xData(1).ToString will always provide pline Handle

        totalAreaFromPline = 0
        totalCoeff = 0
        totalPeople = 0
        totalPpha = 0

        ' With no extended data the array is Nothing, and none of the area, name, coefficient or
        ' PPHA columns are written.
        xDataArray = CType(xDataValue, Object())
        'This grabs the areas stored inside the pipe xdata
        If xDataArray IsNot Nothing AndAlso xDataArray.Length > 1 Then
            If xDataArray.Length >= 3 Then

                ' Fills CoeffAndPeople for this area. Coeff and Ppha are weighted by the scaled
                ' area so that they can be averaged later. People is summed without weighting.
                AreaFromPline = Util.GetAreaFromPlineHangle(xDataArray(1).ToString, drawingobject, CoeffAndPeople, xDataArray(2)) * factor
                totalAreaFromPline += AreaFromPline
                totalCoeff += AreaFromPline * CoeffAndPeople.Coeff
                totalPeople += CoeffAndPeople.People
                AreaNames = CoeffAndPeople.AreaName
                totalPpha += AreaFromPline * CoeffAndPeople.Ppha
            End If
            If xDataArray.Length >= 5 Then

                AreaFromPline = Util.GetAreaFromPlineHangle(xDataArray(3).ToString, drawingobject, CoeffAndPeople, xDataArray(4)) * factor
                totalAreaFromPline += AreaFromPline
                totalCoeff += AreaFromPline * CoeffAndPeople.Coeff
                totalPeople += CoeffAndPeople.People
                ' Names after the first are joined with " , ", so two areas give "A , B".
                AreaNames = AreaNames + " , " + CoeffAndPeople.AreaName
                totalPpha += AreaFromPline * CoeffAndPeople.Ppha
            End If
            If xDataArray.Length >= 7 Then

                AreaFromPline = Util.GetAreaFromPlineHangle(xDataArray(5).ToString, drawingobject, CoeffAndPeople, xDataArray(6)) * factor
                totalAreaFromPline += AreaFromPline
                totalCoeff += AreaFromPline * CoeffAndPeople.Coeff
                totalPeople += CoeffAndPeople.People
                AreaNames = AreaNames + " , " + CoeffAndPeople.AreaName
                totalPpha += AreaFromPline * CoeffAndPeople.Ppha
            End If
            If xDataArray.Length >= 9 Then

                AreaFromPline = Util.GetAreaFromPlineHangle(xDataArray(7).ToString, drawingobject, CoeffAndPeople, xDataArray(8)) * factor
                totalAreaFromPline += AreaFromPline
                totalCoeff += AreaFromPline * CoeffAndPeople.Coeff
                totalPeople += CoeffAndPeople.People
                AreaNames = AreaNames + " , " + CoeffAndPeople.AreaName
                totalPpha += AreaFromPline * CoeffAndPeople.Ppha
            End If
            If xDataArray.Length >= 11 Then

                AreaFromPline = Util.GetAreaFromPlineHangle(xDataArray(9).ToString, drawingobject, CoeffAndPeople, xDataArray(10)) * factor

                totalAreaFromPline += AreaFromPline
                totalCoeff += AreaFromPline * CoeffAndPeople.Coeff
                totalPeople += CoeffAndPeople.People
                AreaNames = AreaNames + " , " + CoeffAndPeople.AreaName
                totalPpha += AreaFromPline * CoeffAndPeople.Ppha
            End If

            If Check_Column(txtTotalArea) Then
                DataToPutIn = txtTotalArea & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, totalAreaFromPline.ToString)
            End If
            If Check_Column(txtAreaName) Then
                DataToPutIn = txtAreaName & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, AreaNames)
            End If
            ' Nothing is written when the total area is 0, which also avoids dividing by it. The
            ' value is the area-weighted average. For example, area 2 with coeff 0.5 and area 3
            ' with coeff 0.8 give (1.0 + 2.4) / 5 = 0.68, shown to at most four decimals.
            If Check_Column(txtCoefficent) And totalAreaFromPline > 0 Then
                DataToPutIn = txtCoefficent & EndRowToCopyTemplate
                If totalCoeff > 0 Then
                    'there is an area
                    SetExcelCell(DataToPutIn, String.Format("{0:0.####}", totalCoeff / totalAreaFromPline))
                ElseIf totalPeople > 0 Then
                    SetExcelCell(DataToPutIn, totalPeople.ToString)
                End If
            End If
            ' Same area-weighted average as the coefficient, and written only when both the area
            ' and the weighted PPHA are positive.
            If Check_Column(txtPPHA) And totalAreaFromPline > 0 And totalPpha > 0 Then
                DataToPutIn = txtPPHA & EndRowToCopyTemplate
                SetExcelCell(DataToPutIn, String.Format("{0:0.####}", totalPpha / totalAreaFromPline))
            End If

        End If

        '=====================================================
        If cboExportProcess.SelectedIndex = 0 Or cboExportProcess.SelectedIndex = 1 Or cboExportProcess.SelectedIndex = 2 Or cboExportProcess.SelectedIndex = 4 Then
            CurrentExcelRow += 1
        End If

    End Sub
    '---------------------------------------------------------
    '---------------------------------------------------------
    '---------------------------------------------------------


    Private Sub WriteStartManholeTotalUDP(ByRef TempStructure As Autodesk.AECC.Interop.Pipe.AeccStructure, ByRef WhereToPutPipeData As Integer, ByRef HighStructure As Autodesk.AECC.Interop.Pipe.AeccStructure, ByRef udpTotalValues As UDPTotals)
        Dim columnToPutDataInto As String
        Dim highmanholename As String

        ' With no high structure the comparison name is empty, so the value of any structure with
        ' a non-empty name is added.
        If Not HighStructure Is Nothing Then
            highmanholename = HighStructure.Name
        Else
            highmanholename = ""
        End If

        ' Without a start structure nothing is written and the totals stay unchanged.
        If Not TempStructure Is Nothing Then
            If Check_Column(txtSMUDPTotal1) And (txtMUDP1name <> "") Then
                'increase total value unless this is the high structure
                columnToPutDataInto = txtSMUDPTotal1 + CStr(WhereToPutPipeData)
                ' The high structure's own value is left out of the total, but the running total
                ' is still written to its cell. For example, a total of 10 on the high structure
                ' writes 10, not 10 plus its own value.
                If TempStructure.Name <> highmanholename Then
                    udpTotalValues.UDPTotalStructureUDPValue1 += TempStructure.GetUdpProperty(txtMUDP1name).ToDouble()
                End If
                SetExcelCell(columnToPutDataInto, udpTotalValues.UDPTotalStructureUDPValue1.ToString)
            End If

            If Check_Column(txtSMUDPTotal2) And (txtMUDP2name <> "") Then
                ' The row number is appended with CStr, giving the same cell address form as the
                ' main export method.
                columnToPutDataInto = txtSMUDPTotal2 + CStr(WhereToPutPipeData)
                If TempStructure.Name <> highmanholename Then
                    udpTotalValues.UDPTotalStructureUDPValue2 += TempStructure.GetUdpProperty(txtMUDP2name).ToDouble()
                End If
                SetExcelCell(columnToPutDataInto, udpTotalValues.UDPTotalStructureUDPValue2.ToString)
            End If

            If Check_Column(txtSMUDPTotal3) And (txtMUDP3name <> "") Then
                columnToPutDataInto = txtSMUDPTotal3 + CStr(WhereToPutPipeData)
                If TempStructure.Name <> highmanholename Then
                    udpTotalValues.UDPTotalStructureUDPValue3 += TempStructure.GetUdpProperty(txtMUDP3name).ToDouble()
                End If
                SetExcelCell(columnToPutDataInto, udpTotalValues.UDPTotalStructureUDPValue3.ToString)
            End If

            If Check_Column(txtSMUDPTotal4) And (txtMUDP4name <> "") Then
                columnToPutDataInto = txtSMUDPTotal4 + CStr(WhereToPutPipeData)
                If TempStructure.Name <> highmanholename Then
                    udpTotalValues.UDPTotalStructureUDPValue4 += TempStructure.GetUdpProperty(txtMUDP4name).ToDouble()
                End If
                SetExcelCell(columnToPutDataInto, udpTotalValues.UDPTotalStructureUDPValue4.ToString)
            End If
        End If

    End Sub

End Class
End Namespace
