' Writes one pipe as a row of an Excel worksheet, with its network, shape and size, inverts,
' hydraulic values, start and end structures, and the area and population values taken from its
' XData. ExportASinglePipe_Step2 picks the target row from the export mode in cboExportProcess. It
' may insert a row there and copy the template formatting onto it, then fills each column that
' passes Check_Column, addressing cells as column letters plus row number. Running UDP totals come
' from GetFlowsToCurrentPipeHighStructure and are passed by reference through
' WriteStartManholeTotalUDP, so the structures add to the same totals. The shared CurrentExcelRow
' counter is advanced at the end in every mode except mode 3.
Imports System.ComponentModel
Imports System.Windows
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports NetMapTopologyPublisher
Imports OSGeo.MapGuide

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Exports one pipe in three steps: choose the row, shape it, then write the columns.
    ''' currentpipe.ExportPipeGroup(0).pipeAeccObj is the underlying COM pipe, read for part data,
    ''' alignment, description and XData. shouldAddEmptyRow matters only in modes 3 and 4 when the
    ''' pipe is not already in the sheet. listOfPipesSelected is used only to gather the upstream
    ''' UDP totals.
    ''' </summary>
    Private Sub ExportASinglePipe_Step2(ByVal currentpipe As PipeImportExportItem, ByVal shouldAddEmptyRow As Boolean, ByVal listOfPipesSelected As List(Of PipeRunPipe))

        Dim SM As AeccStructure
        Dim EM As AeccStructure
        Dim excelWriteCell As Excel.Range
        Dim CellAddress As String
        ' Stays "circular" unless a part data field with context 402 or 403 is found, so a pipe
        ' without those fields is written as circular.
        Dim shapeType = "circular"

        Dim pipeWidth As Double
        Dim pipeWidthMetric As Double
        Dim pipeHeight As Double
        Dim pipeHeightMetric As Double


        Dim PipeOrStructureUnit As String

        Dim i As Integer

        ' A value of -1 means no row is inserted (insertRowIndex) or no template copy is done
        ' (lastRowIndex); lastRowIndex is also the row number every cell address uses.
        Dim insertRowIndex As Integer = -1
        Dim lastRowIndex As Integer = -1
        Dim copyTemplateStyle As Boolean = False
        Dim pipePreviouslyExported As Boolean = False
        ' Set through FindAPipeinExcel in modes 3 and 4; it stays -1 in the other modes.
        Dim pipeRowIndex As Integer = -1


        ' Mode 0 inserts a fresh row at CurrentExcelRow and writes into it without template
        ' formatting.
        If Me.cboExportProcess.SelectedIndex = 0 Then
            insertRowIndex = CurrentExcelRow
            lastRowIndex = CurrentExcelRow
            copyTemplateStyle = False
        End If

        ' Mode 1 is the same as mode 0, but the template row is copied onto the inserted row
        ' first.
        If Me.cboExportProcess.SelectedIndex = 1 Then
            insertRowIndex = CurrentExcelRow
            lastRowIndex = CurrentExcelRow
            copyTemplateStyle = True
        End If


        ' Mode 2 overwrites the cells of CurrentExcelRow in place, with no insert.
        If Me.cboExportProcess.SelectedIndex = 2 Then
            insertRowIndex = -1
            lastRowIndex = CurrentExcelRow
            copyTemplateStyle = False
        End If


        ' Modes 3 and 4 look the pipe up by name in the sheet. When it is absent and
        ' shouldAddEmptyRow is set, the target moves one row down, e.g. a returned index of 20
        ' becomes 21.
        If Me.cboExportProcess.SelectedIndex = 3 Or Me.cboExportProcess.SelectedIndex = 4 Then
            pipePreviouslyExported = FindAPipeinExcel(currentpipe.Name, pipeRowIndex)
            If Not pipePreviouslyExported And shouldAddEmptyRow Then
                pipeRowIndex = pipeRowIndex + 1
            End If
        End If

        If Me.cboExportProcess.SelectedIndex = 3 Then
            ' Mode 3 only updates rows that already exist, so a new pipe is skipped entirely and
            ' CurrentExcelRow is not advanced.
            If Not pipePreviouslyExported Then Exit Sub
            insertRowIndex = -1
            lastRowIndex = pipeRowIndex
            copyTemplateStyle = False
        End If

        If Me.cboExportProcess.SelectedIndex = 4 Then
            ' Mode 4 inserts a formatted row for a pipe it has not seen before and otherwise
            ' rewrites the existing row in place.
            If Not pipePreviouslyExported Then
                insertRowIndex = pipeRowIndex
                lastRowIndex = pipeRowIndex
                copyTemplateStyle = True
            Else
                insertRowIndex = -1
                lastRowIndex = pipeRowIndex
                copyTemplateStyle = False

            End If
        End If

        ' Shifting the rows down leaves an empty row at insertRowIndex. lastRowIndex equals
        ' insertRowIndex in every inserting mode, so the writes below land in the new row.
        If insertRowIndex >= 0 Then
            excelWriteCell = ExcelWorkSheet.Rows(insertRowIndex)
            excelWriteCell.Insert(Excel.XlInsertShiftDirection.xlShiftDown, Type.Missing)
        End If


        ' The template is copied only when the template row text is numeric, so a blank or
        ' non-numeric entry leaves the row unformatted.
        If copyTemplateStyle = True And lastRowIndex >= 0 Then
            If Check_Numeric(Me.txtTemplateRow.Text) = True Then
                excelWriteCell = ExcelWorkSheet.Rows(lastRowIndex)
                TemplateRange.Copy(excelWriteCell)

            End If
        End If

        ' Scans every part data field of the pipe; the last field with a matching context decides
        ' both shapeType and the unit. If none matches, PipeOrStructureUnit stays Nothing.
        For i = 0 To currentpipe.ExportPipeGroup(0).pipeAeccObj.PartDataRecord.Count - 1
            Dim dataField As AeccPartDataField
            dataField = currentpipe.ExportPipeGroup(0).pipeAeccObj.PartDataRecord.Item(i)
            If dataField.Context = 401 Then
                PipeOrStructureUnit = dataField.Units
                shapeType = "circular"
            End If

            If dataField.Context = 402 Or dataField.Context = 403 Then
                PipeOrStructureUnit = dataField.Units
                shapeType = "rectangular"
            End If

        Next

        'NETWORK NAME
        If Check_Column(txtNetworkName) = True Then
            ' The address joins the column letters with the row, e.g. column "B" and row 12 give
            ' "B12".
            CellAddress = txtNetworkName + lastRowIndex.ToString
            SetExcelCell(CellAddress, PipeNetwork.Name)
        End If

        'ALIGNMENT NAME
        If Check_Column(txtAlignName) = True Then
            CellAddress = txtAlignName + lastRowIndex.ToString
            ' A pipe without an alignment leaves this cell untouched, so in modes 2, 3 and 4 an
            ' earlier value stays.
            If currentpipe.ExportPipeGroup(0).pipeAeccObj.Alignment IsNot Nothing Then
                SetExcelCell(CellAddress, currentpipe.ExportPipeGroup(0).pipeAeccObj.Alignment.Name)
            End If
        End If

        'NAME
        If Check_Column(txtPipeName) = True Then
            CellAddress = txtPipeName + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.Name)
        End If

        'DESCRIPTION
        If Check_Column(txtDescription) = True Then
            CellAddress = txtDescription + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.ExportPipeGroup(0).pipeAeccObj.Description)
        End If

        'LENGTH
        If Check_Column(txtLength) = True Then
            CellAddress = txtLength + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.Length2D.ToString)
        End If

        'SLOPE
        If Check_Column(txtSlope) = True Then
            CellAddress = txtSlope + lastRowIndex.ToString
            ' Slope goes through the percent variant of the cell writer, unlike the plain numeric
            ' columns.
            SetExcelCellPercent(CellAddress, currentpipe.Slope.ToString)
        End If

        'HEIGHT/DIAMETER 
        If shapeType = "rectangular" Then
            If Check_Column(txtWidth) = True Then
                CellAddress = txtWidth + lastRowIndex.ToString
                pipeWidth = currentpipe.InnerDiameterOrWidth
                'WE ARE ASSUMING THAT THE DIAMETER IS DEFINED IN THE DRAWING UNITS
                If PipeOrStructureUnit = "mm" Then
                    pipeWidthMetric = pipeWidth * 1000.0
                End If
                If PipeOrStructureUnit = "inch" Then
                    pipeWidthMetric = pipeWidth * 12.0
                End If

                ' The value is scaled by 1000 for "mm" and by 12 for "inch", e.g. 0.45 with "mm"
                ' gives 450. Any other unit leaves pipeWidthMetric at its default of 0, and 0 is
                ' written.
                SetExcelCell(CellAddress, pipeWidthMetric.ToString)
            End If

            'HEIGHT
            If Check_Column(txtHeight) = True Then
                CellAddress = txtHeight + lastRowIndex.ToString
                pipeHeight = currentpipe.InnerHeight
                'WE ARE ASSUMING THAT THE DIAMETER IS DEFINED IN THE DRAWING UNITS
                If PipeOrStructureUnit = "mm" Then
                    pipeHeightMetric = pipeHeight * 1000.0
                End If
                If PipeOrStructureUnit = "inch" Then
                    pipeHeightMetric = pipeHeight * 12.0
                End If

                ' Same scaling as the width, applied to InnerHeight.
                SetExcelCell(CellAddress, pipeHeightMetric.ToString)
            End If
        Else
            'DIAMETER
            If Check_Column(txtDiameter) = True Then
                CellAddress = txtDiameter + lastRowIndex.ToString
                pipeWidth = currentpipe.InnerDiameterOrWidth
                'WE ARE ASSUMING THAT THE DIAMETER IS DEFINED IN THE DRAWING UNITS
                If PipeOrStructureUnit = "mm" Then
                    pipeWidthMetric = pipeWidth * 1000.0
                End If
                If PipeOrStructureUnit = "inch" Then
                    pipeWidthMetric = pipeWidth * 12.0
                End If

                ' Same unit scaling as the rectangular width, e.g. 1.5 with "inch" gives 18.
                SetExcelCell(CellAddress, pipeWidthMetric.ToString)
            End If
        End If

        'PART FAMILY 
        If Check_Column(txtPartFamily) = True Then
            CellAddress = txtPartFamily + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.PartFamily.Name)
        End If

        'THICKNESS
        If Check_Column(txtThickness) = True Then
            CellAddress = txtThickness + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.WallThickness.ToString)
        End If

        ' Reset to the raw inner height of a rectangular pipe or diameter of a circular one,
        ' because the branches above may have skipped reading it. The invert is the centre-line
        ' Z less half of this, e.g. Z 100.50 with diameter 0.60 gives 100.20.
        pipeWidth = If(shapeType = "rectangular", currentpipe.InnerHeight, currentpipe.InnerDiameterOrWidth)

        'START INVERT
        If Check_Column(txtStartInvert) = True Then
            CellAddress = txtStartInvert + lastRowIndex.ToString
            SetExcelCell(CellAddress, (currentpipe.StartPoint.Z - (pipeWidth / 2.0)).ToString)
        End If

        'END INVERT
        If Check_Column(txtEndInvert) = True Then
            CellAddress = txtEndInvert + lastRowIndex.ToString
            SetExcelCell(CellAddress, (currentpipe.EndPoint.Z - (pipeWidth / 2.0)).ToString)
        End If

        'HGL UP
        If Check_Column(txtHGLUp) = True Then
            CellAddress = txtHGLUp + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.HGLUp.ToString)
        End If

        'HGL DOWN
        If Check_Column(txtHGLDown) = True Then
            CellAddress = txtHGLDown + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.HGLDown.ToString)
        End If

        'PIPE EGL UP
        If Check_Column(txtPipeEGLUp) = True Then
            CellAddress = txtPipeEGLUp + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.EGLUp.ToString)
        End If

        'PIPE EGL DOWN
        If Check_Column(txtPipeEGLDown) = True Then
            CellAddress = txtPipeEGLDown + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.EGLDown.ToString)
        End If

        'HANDLE
        If Check_Column(txtHandle) = True Then
            CellAddress = txtHandle + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.Handle.ToString)
        End If

        'BEDDING
        If Check_Column(txtBedding) = True Then
            CellAddress = txtBedding + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.Bedding)
        End If
        'flow
        If Check_Column(txtFlowRate) = True Then
            CellAddress = txtFlowRate + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.FlowRate)
        End If



        If Check_Column(txtDeflectionAngle) = True Then
            CellAddress = txtDeflectionAngle + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.DeflectionAngle.ToString)
        End If


        'PIPE User Defined Properties
        If Check_Column(txtPipeUDP1) = True And Not txtPipeUDP1Name = "" Then
            CellAddress = txtPipeUDP1 + lastRowIndex.ToString
            ' A pipe UDP column is written only when both its column and its property name are
            ' filled in. GetUDP is called with True for each of the four.
            SetExcelCell(CellAddress, currentpipe.GetUDP(txtPipeUDP1Name, True))
        End If
        If Check_Column(txtPipeUDP2) = True And Not txtPipeUDP2Name = "" Then
            CellAddress = txtPipeUDP2 + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.GetUDP(txtPipeUDP2Name, True))
        End If
        If Check_Column(txtPipeUDP3) = True And Not txtPipeUDP3Name = "" Then
            CellAddress = txtPipeUDP3 + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.GetUDP(txtPipeUDP3Name, True))
        End If
        If Check_Column(txtPipeUDP4) = True And Not txtPipeUDP4Name = "" Then
            CellAddress = txtPipeUDP4 + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.GetUDP(txtPipeUDP4Name, True))
        End If


        If Check_Column(txtPipeMinCover) = True Then
            CellAddress = txtPipeMinCover + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.MinCover.ToString)
        End If

        If Check_Column(txtPipeMaxCover) = True Then
            CellAddress = txtPipeMaxCover + lastRowIndex.ToString
            SetExcelCell(CellAddress, currentpipe.MaxCover.ToString)
        End If

        Dim udpTotalValues As New UDPTotals
        Dim HighStructure As AeccStructure
        ' The high structure decides which end is excluded from the structure UDP totals in
        ' WriteStartManholeTotalUDP.
        HighStructure = currentpipe.GetHighStructure
        ' The totals returned here already hold the values gathered for the selected pipes; each
        ' enabled total below then adds this pipe's own UDP.
        udpTotalValues = GetFlowsToCurrentPipeHighStructure(currentpipe, listOfPipesSelected, HighStructure)

        'PIPE User Defined Properties Total
        If Check_Column(txtPipeUDPTotal1) = True And Not txtPipeUDPTotal1Name = "" Then
            CellAddress = txtPipeUDPTotal1 + lastRowIndex.ToString
            ' For example, a gathered total of 12.5 plus this pipe's 2.5 writes 15. The sum stays
            ' in udpTotalValues, but the structure totals use separate fields.
            udpTotalValues.UDPTotalPipeUDPValue1 += currentpipe.GetUDP(txtPipeUDPTotal1Name, True).ToDouble
            SetExcelCell(CellAddress, udpTotalValues.UDPTotalPipeUDPValue1.ToString)
        End If
        If Check_Column(txtPipeUDPTotal2) = True And Not txtPipeUDPTotal2Name = "" Then
            CellAddress = txtPipeUDPTotal2 + lastRowIndex.ToString
            udpTotalValues.UDPTotalPipeUDPValue2 += currentpipe.GetUDP(txtPipeUDPTotal2Name, True).ToDouble
            SetExcelCell(CellAddress, udpTotalValues.UDPTotalPipeUDPValue2.ToString)
        End If
        If Check_Column(txtPipeUDPTotal3) = True And Not txtPipeUDPTotal3Name = "" Then
            CellAddress = txtPipeUDPTotal3 + lastRowIndex.ToString
            udpTotalValues.UDPTotalPipeUDPValue3 += currentpipe.GetUDP(txtPipeUDPTotal3Name, True).ToDouble
            SetExcelCell(CellAddress, udpTotalValues.UDPTotalPipeUDPValue3.ToString)
        End If
        If Check_Column(txtPipeUDPTotal4) = True And Not txtPipeUDPTotal4Name = "" Then
            CellAddress = txtPipeUDPTotal4 + lastRowIndex.ToString
            udpTotalValues.UDPTotalPipeUDPValue4 += currentpipe.GetUDP(txtPipeUDPTotal4Name, True).ToDouble
            SetExcelCell(CellAddress, udpTotalValues.UDPTotalPipeUDPValue4.ToString)
        End If


        'START MANHOLE NAME
        SM = currentpipe.StartStructure

        ' The start structure can be Nothing, and then all its columns are left untouched.
        If SM Is Nothing = False Then
            If Check_Column(txtSMName) = True Then
                CellAddress = txtSMName + lastRowIndex.ToString
                SetExcelCell(CellAddress, SM.Name)
            End If

            If Check_Column(txtSMDiameter) = True Then
                CellAddress = txtSMDiameter + lastRowIndex.ToString
                ' The inner diameter is passed as is, without the ToString that the rim and sump
                ' values get.
                SetExcelCell(CellAddress, SM.StructureInnerDiameterOrWidth)
            End If

            If Check_Column(txtSMRim) = True Then
                CellAddress = txtSMRim + lastRowIndex.ToString
                SetExcelCell(CellAddress, SM.RimElevation.ToString)
            End If

            If Check_Column(txtSMSump) = True Then
                CellAddress = txtSMSump + lastRowIndex.ToString
                SetExcelCell(CellAddress, SM.SumpDepth.ToString)
            End If

            ' Start and end structures share the same four UDP names (txtMUDP1name to
            ' txtMUDP4name); only the target columns differ.
            If Check_Column(txtSMUDP1) = True And txtMUDP1name <> "" Then
                CellAddress = txtSMUDP1 + lastRowIndex.ToString
                SetExcelCell(CellAddress, SM.GetUdpProperty(txtMUDP1name))
            End If

            If Check_Column(txtSMUDP2) = True And txtMUDP2name <> "" Then
                CellAddress = txtSMUDP2 + lastRowIndex.ToString
                SetExcelCell(CellAddress, SM.GetUdpProperty(txtMUDP2name))
            End If

            If Check_Column(txtSMUDP3) = True And txtMUDP3name <> "" Then
                CellAddress = txtSMUDP3 + lastRowIndex.ToString
                SetExcelCell(CellAddress, SM.GetUdpProperty(txtMUDP3name))
            End If

            If Check_Column(txtSMUDP4) = True And txtMUDP4name <> "" Then
                CellAddress = txtSMUDP4 + lastRowIndex.ToString
                SetExcelCell(CellAddress, SM.GetUdpProperty(txtMUDP4name))
            End If

        End If
        EM = currentpipe.EndStructure

        ' The end structure can also be Nothing, and then its columns are skipped.
        If EM Is Nothing = False Then
            If Check_Column(txtEMName) = True Then
                CellAddress = txtEMName + lastRowIndex.ToString
                SetExcelCell(CellAddress, EM.Name)
            End If

            If Check_Column(txtEMDiameter) = True Then
                CellAddress = txtEMDiameter + lastRowIndex.ToString
                SetExcelCell(CellAddress, EM.StructureInnerDiameterOrWidth)
            End If


            If Check_Column(txtEMRim) = True Then
                CellAddress = txtEMRim + lastRowIndex.ToString
                SetExcelCell(CellAddress, EM.RimElevation.ToString)
            End If

            If Check_Column(txtEMSump) = True Then
                CellAddress = txtEMSump + lastRowIndex.ToString
                SetExcelCell(CellAddress, EM.SumpDepth.ToString)
            End If


            If Check_Column(txtEMUDP1) = True And txtMUDP1name <> "" Then
                CellAddress = txtEMUDP1 + lastRowIndex.ToString
                SetExcelCell(CellAddress, EM.GetUdpProperty(txtMUDP1name))
            End If

            If Check_Column(txtEMUDP2) = True And txtMUDP2name <> "" Then
                CellAddress = txtEMUDP2 + lastRowIndex.ToString
                SetExcelCell(CellAddress, EM.GetUdpProperty(txtMUDP2name))
            End If


            If Check_Column(txtEMUDP3) = True And txtMUDP3name <> "" Then
                CellAddress = txtEMUDP3 + lastRowIndex.ToString
                SetExcelCell(CellAddress, EM.GetUdpProperty(txtMUDP3name))
            End If

            If Check_Column(txtEMUDP4) = True And txtMUDP4name <> "" Then
                CellAddress = txtEMUDP4 + lastRowIndex.ToString
                SetExcelCell(CellAddress, EM.GetUdpProperty(txtMUDP4name))
            End If

        End If


        'START MANHOLE TOTAL UDP
        'END MANHOLE TOTAL UDP
        If HighStructure Is SM Then
            ' The order matters because the totals are shared by reference and each writer adds
            ' before it writes. When the high structure is the start, the start cell gets the
            ' total without its own value, and the end writer runs afterwards.
            WriteStartManholeTotalUDP(SM, lastRowIndex, HighStructure, udpTotalValues)
            WriteEndManholeTotalUDP(EM, lastRowIndex, HighStructure, udpTotalValues)
        Else
            ' Otherwise the end structure is written first, and the start writer, which runs
            ' afterwards, starts from whatever the end writer left in udpTotalValues.
            WriteEndManholeTotalUDP(EM, lastRowIndex, HighStructure, udpTotalValues)
            WriteStartManholeTotalUDP(SM, lastRowIndex, HighStructure, udpTotalValues)
        End If

        'POPULATION


        Dim conversionToMeterSquare As Double
        ' Every area from the XData is multiplied by this factor, chosen by the MetricOrImperial
        ' setting; the totals and the weighted values below are in the converted unit.
        If MetricOrImperial = "imperial" Then
            conversionToMeterSquare = 0.000022956
        Else
            conversionToMeterSquare = 0.0001
        End If

        'Data from AutoCAD Population
        Dim myXdata As Object
        ' Reads the pipe's "LDS_PIPE" XData. Items 1 and 2, 3 and 4, and so on up to 9 and 10, are
        ' taken as pairs, giving at most five areas.
        currentpipe.ExportPipeGroup(0).pipeAeccObj.GetXData("LDS_PIPE", Nothing, myXdata)
        Dim PipeOptionalValues As New PipeImportExportOptionalValues
        Dim WhatTotalArea As Double
        Dim TotalArea As Double = 0
        Dim PipeGainDPA As Double = 0
        Dim TotalPopulation As Double = 0
        Dim TotalAreaName As String = Nothing
        Dim TotalPipeGainPPHA As Double = 0
        Dim PipeID As New ObjectId
        ' CType turns a missing XData result into Nothing, which the check below then skips.
        Dim XDataArray = CType(myXdata, Object())
        ' An array of length 2 passes this check but feeds no pair, so the outputs below are
        ' written with a zero area.
        If XDataArray Is Nothing = False Then
            If XDataArray.Length > 1 Then
                If XDataArray.Length >= 3 Then
                    ' The pair's first item goes in as text and its second as is. After the call,
                    ' PipeOptionalValues is read for Coeff, People, AreaName and Ppha. The area
                    ' weights the coefficient and the PPHA sums, while People is added unweighted.
                    WhatTotalArea = Util.GetAreaFromPlineHangle(XDataArray(1).ToString, PipeID, PipeOptionalValues, XDataArray(2)) * conversionToMeterSquare
                    TotalArea = TotalArea + WhatTotalArea
                    PipeGainDPA = PipeGainDPA + (WhatTotalArea * PipeOptionalValues.Coeff)
                    TotalPopulation = TotalPopulation + PipeOptionalValues.People

                    TotalAreaName = PipeOptionalValues.AreaName
                    TotalPipeGainPPHA = TotalPipeGainPPHA + (WhatTotalArea * PipeOptionalValues.Ppha)
                End If
                ' Each further pair is used only when the array reaches its second index, e.g. a
                ' length of 5 uses pairs (1,2) and (3,4) but not (5,6). Area names are joined with
                ' " , ".
                If XDataArray.Length >= 5 Then
                    WhatTotalArea = Util.GetAreaFromPlineHangle(XDataArray(3).ToString, PipeID, PipeOptionalValues, XDataArray(4)) * conversionToMeterSquare
                    TotalArea = TotalArea + WhatTotalArea
                    PipeGainDPA = PipeGainDPA + (WhatTotalArea * PipeOptionalValues.Coeff)
                    TotalPopulation = TotalPopulation + PipeOptionalValues.People

                    TotalAreaName = TotalAreaName + " , " + PipeOptionalValues.AreaName
                    TotalPipeGainPPHA = TotalPipeGainPPHA + (WhatTotalArea * PipeOptionalValues.Ppha)
                End If
                If XDataArray.Length >= 7 Then
                    WhatTotalArea = Util.GetAreaFromPlineHangle(XDataArray(5).ToString, PipeID, PipeOptionalValues, XDataArray(6)) * conversionToMeterSquare
                    TotalArea = TotalArea + WhatTotalArea
                    PipeGainDPA = PipeGainDPA + (WhatTotalArea * PipeOptionalValues.Coeff)
                    TotalPopulation = TotalPopulation + PipeOptionalValues.People

                    TotalAreaName = TotalAreaName + " , " + PipeOptionalValues.AreaName
                    TotalPipeGainPPHA = TotalPipeGainPPHA + (WhatTotalArea * PipeOptionalValues.Ppha)
                End If

                If XDataArray.Length >= 9 Then
                    WhatTotalArea = Util.GetAreaFromPlineHangle(XDataArray(7).ToString, PipeID, PipeOptionalValues, XDataArray(8)) * conversionToMeterSquare
                    TotalArea = TotalArea + WhatTotalArea
                    PipeGainDPA = PipeGainDPA + (WhatTotalArea * PipeOptionalValues.Coeff)
                    TotalPopulation = TotalPopulation + PipeOptionalValues.People

                    TotalAreaName = TotalAreaName + " , " + PipeOptionalValues.AreaName
                    TotalPipeGainPPHA = TotalPipeGainPPHA + (WhatTotalArea * PipeOptionalValues.Ppha)
                End If

                If XDataArray.Length >= 11 Then
                    WhatTotalArea = Util.GetAreaFromPlineHangle(XDataArray(9).ToString, PipeID, PipeOptionalValues, XDataArray(10)) * conversionToMeterSquare
                    TotalArea = TotalArea + WhatTotalArea
                    PipeGainDPA = PipeGainDPA + (WhatTotalArea * PipeOptionalValues.Coeff)
                    TotalPopulation = TotalPopulation + PipeOptionalValues.People

                    TotalAreaName = TotalAreaName + " , " + PipeOptionalValues.AreaName
                    TotalPipeGainPPHA = TotalPipeGainPPHA + (WhatTotalArea * PipeOptionalValues.Ppha)
                End If


                'OUTPUTS
                If Check_Column(txtTotalArea) = True Then
                    ' Total area is the sum of the converted areas of every pair read.
                    CellAddress = txtTotalArea + lastRowIndex.ToString
                    SetExcelCell(CellAddress, TotalArea.ToString)
                End If

                If Check_Column(txtAreaName) = True Then
                    CellAddress = txtAreaName + lastRowIndex.ToString
                    SetExcelCell(CellAddress, TotalAreaName)
                End If

                If Check_Column(txtCoefficent) = True Then
                    'EXCEPTION - ONLY WRITE COEFFICIENT IS THERE IS AN AREA
                    If TotalArea > 0.0 Then
                        CellAddress = txtCoefficent + lastRowIndex.ToString
                        If PipeGainDPA > 0.0 Then
                            ' Writes the area-weighted mean coefficient to four decimals, e.g.
                            ' areas 0.2 and 0.3 with coefficients 0.5 and 0.8 give (0.1 + 0.24) /
                            ' 0.5 = 0.68.
                            SetExcelCell(CellAddress, String.Format("{0:0.####}", PipeGainDPA / TotalArea))
                        Else
                            If TotalPopulation > 0.0 Then
                                ' When the weighted coefficient sum is zero, the same column holds
                                ' the people count instead, and only if that is positive.
                                SetExcelCell(CellAddress, TotalPopulation.ToString)
                            End If
                        End If
                    End If
                End If

                If Check_Column(txtPPHA) = True Then
                    'WE ARE JUST FORCING THE EXPORT TO BE IN PPHA
                    If TotalArea > 0.0 And TotalPipeGainPPHA > 0.0 Then
                        'EXCEPTION - ONLY WRITE PPHA IS THERE IS AN AREA
                        CellAddress = txtPPHA + lastRowIndex.ToString
                        ' Writes the area-weighted PPHA to four decimals and needs both a positive
                        ' area and a positive weighted sum, e.g. area 0.5 with a sum of 20 gives
                        ' 40.
                        SetExcelCell(CellAddress, String.Format("{0:0.####}", TotalPipeGainPPHA / TotalArea))
                    End If
                End If

            End If
        End If

        ' CurrentExcelRow is advanced in mode 4 even when an existing row was rewritten, and never
        ' in mode 3.
        If Me.cboExportProcess.SelectedIndex = 0 Or Me.cboExportProcess.SelectedIndex = 1 Or Me.cboExportProcess.SelectedIndex = 2 Or Me.cboExportProcess.SelectedIndex = 4 Then
            CurrentExcelRow += 1
        End If

    End Sub
    ''' <summary>
    ''' Writes the four start-structure UDP total columns for row WhereToPutPipeData. Each enabled
    ''' column adds the structure's own UDP to the running total, then writes that total. Because
    ''' udpTotalValues is ByRef, the additions carry back to the caller and into the end-structure
    ''' totals that may be written afterwards.
    ''' </summary>
    Private Sub WriteStartManholeTotalUDP(ByRef TempStructure As AeccStructure, ByRef WhereToPutPipeData As Integer, ByRef HighStructure As AeccStructure, ByRef udpTotalValues As UDPTotals)

        Dim CellAddress As String
        Dim HighStructureName As String


        ' With no high structure the name compared below is "", so any structure with a non-empty
        ' name has its UDP added.
        If HighStructure IsNot Nothing Then
            HighStructureName = HighStructure.Name
        Else
            HighStructureName = ""
        End If


        If TempStructure Is Nothing = False Then


            If Check_Column(txtSMUDPTotal1) = True And txtMUDP1name <> "" Then
                CellAddress = txtSMUDPTotal1 + WhereToPutPipeData.ToString
                ' The high structure, matched by name, is not added to its own total, but its cell
                ' still receives the running total.
                If TempStructure.Name <> HighStructureName Then
                    udpTotalValues.UDPTotalStructureUDPValue1 += TempStructure.GetUdpProperty(txtMUDP1name).ToDouble
                End If
                ' The total is written even when nothing was added, e.g. a running 30 stays 30 for
                ' the high structure.
                SetExcelCell(CellAddress, udpTotalValues.UDPTotalStructureUDPValue1.ToString)
            End If


            If Check_Column(txtSMUDPTotal2) = True And txtMUDP2name <> "" Then
                CellAddress = txtSMUDPTotal2 + WhereToPutPipeData.ToString
                If TempStructure.Name <> HighStructureName Then
                    udpTotalValues.UDPTotalStructureUDPValue2 += TempStructure.GetUdpProperty(txtMUDP2name).ToDouble
                End If
                SetExcelCell(CellAddress, udpTotalValues.UDPTotalStructureUDPValue2.ToString)
            End If

            ' The third and fourth totals repeat the same add-then-write rule for their own UDP
            ' name and column.
            If Check_Column(txtSMUDPTotal3) = True And txtMUDP3name <> "" Then
                CellAddress = txtSMUDPTotal3 + WhereToPutPipeData.ToString
                If TempStructure.Name <> HighStructureName Then
                    udpTotalValues.UDPTotalStructureUDPValue3 += TempStructure.GetUdpProperty(txtMUDP3name).ToDouble
                End If
                SetExcelCell(CellAddress, udpTotalValues.UDPTotalStructureUDPValue3.ToString)
            End If


            If Check_Column(txtSMUDPTotal4) = True And txtMUDP4name <> "" Then
                CellAddress = txtSMUDPTotal4 + WhereToPutPipeData.ToString
                If TempStructure.Name <> HighStructureName Then
                    udpTotalValues.UDPTotalStructureUDPValue4 += TempStructure.GetUdpProperty(txtMUDP4name).ToDouble
                End If
                SetExcelCell(CellAddress, udpTotalValues.UDPTotalStructureUDPValue4.ToString)
            End If

        End If

    End Sub
End Class
