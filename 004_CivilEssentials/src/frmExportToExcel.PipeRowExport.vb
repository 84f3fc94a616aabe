Option Compare Text

Imports System.Windows.Forms
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports CE = Autodesk.Civil
Imports Microsoft.Office.Interop

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ' Pipe Variables

    ' Structure Variables

    ' Start Manhole Variables

    ' End Manhole Variables

    ''' <summary>
    ''' Writes one pipe into one sheet row, chosen by cboExportProcess: 0 inserts a blank row at
    ''' CurrentExcelRow, 1 inserts there and pastes the template, 2 writes over CurrentExcelRow with
    ''' no insert, 3 only updates a row already holding the pipe's name, 4 updates that row or else
    ''' inserts one from the template.
    ''' </summary>
    Private Sub ExportASinglePipe_Step2(currentpipe As PipeImportExportItem, shouldAddEmptyRow As Boolean, listOfPipesSelected As List(Of PipeRunPipe))
        'Gather the data to be put into Excel spread sheet
        Dim PipeInnerDiameter As Double
        Dim PipeInnerDiameterUnit As Double
        Dim PipeInnerHeight As Double
        Dim PipeInnerHeightUnit As Double
        Dim TempUnitString As String
        Dim ColumnName As String
        Dim ShapeType As String = "circular"
        Dim NeedToAddAnExtraRow As Integer = -1 ' This determines if the code needs to add a row to copy the template into
        Dim NeedToPutInPipeData As Integer = -1 ' This determines the row that the pipe data will be put into
        Dim NeedToPutInTemplate As Boolean = False

        ' This stays -1 until FindAPipeinExcel sets it. It is used only in modes 3 and 4.
        Dim WhatRowShouldPipeGoIn As Integer = -1

        ' Step 1) Need to figure out what needs to be added to the spread sheet
        ' -----------------------------------------------------------------------

        If cboExportProcess.SelectedIndex = 0 Then
            ' Data to Spreadsheet' is selected, so go through and place data at end and not from template
            ' Start with inserting a row into the excel spread sheet
            NeedToAddAnExtraRow = CurrentExcelRow
            NeedToPutInPipeData = CurrentExcelRow

            NeedToPutInTemplate = False
        End If

        If cboExportProcess.SelectedIndex = 1 Then
            ' Data and New from Template is selected, so go through add a row at end and copy the template
            ' Start with inserting a row into the excel spread sheet
            NeedToAddAnExtraRow = CurrentExcelRow
            NeedToPutInPipeData = CurrentExcelRow
            NeedToPutInTemplate = True
        End If

        If cboExportProcess.SelectedIndex = 2 Then
            ' Just add new from template 
            NeedToAddAnExtraRow = -1
            NeedToPutInPipeData = CurrentExcelRow

            NeedToPutInTemplate = False
        End If

        Dim isAPipeAdded As Boolean = False

        If cboExportProcess.SelectedIndex = 3 Or cboExportProcess.SelectedIndex = 4 Then
            ' Overwrite existing if it exists

            isAPipeAdded = FindAPipeinExcel(currentpipe.Name, WhatRowShouldPipeGoIn)

            ' When the name is not found and an empty row is wanted, the target is the row after
            ' the one FindAPipeinExcel returned.
            If isAPipeAdded = False And shouldAddEmptyRow = True Then
                WhatRowShouldPipeGoIn = WhatRowShouldPipeGoIn + 1
            End If

        End If

        ' GoTo NextPass also skips the row-counter increment, so update-only mode never moves
        ' CurrentExcelRow.
        If cboExportProcess.SelectedIndex = 3 Then
            ' Only update if it exists, if not, skip it
            '----------------------------------------------

            'If the sheet and template are open in Excel, the Find will return the pipe name the userform is dealing with
            If isAPipeAdded = False Then
                ' the pipe is not in the sheet, so don't deal with the spreadsheet and go to the next pipe
                GoTo NextPass
            End If

            ' Update-only mode never inserts rows or pastes the template. It overwrites cells in
            ' the row that was found.
            NeedToAddAnExtraRow = -1

            NeedToPutInPipeData = WhatRowShouldPipeGoIn

            NeedToPutInTemplate = False
        End If

        If cboExportProcess.SelectedIndex = 4 Then
            ' Add new from Template or Update
            If isAPipeAdded = False Then
                ' Add the pipe with a template
                NeedToAddAnExtraRow = WhatRowShouldPipeGoIn
                NeedToPutInPipeData = WhatRowShouldPipeGoIn
                NeedToPutInTemplate = True
            Else
                ' Don't add a template, but do update the existing pipe found
                NeedToAddAnExtraRow = -1
                NeedToPutInPipeData = WhatRowShouldPipeGoIn
                NeedToPutInTemplate = False
            End If
        End If

        ' The insert shifts existing rows down and must run before the template paste, so the
        ' template lands in the new blank row and not over existing data.
        If NeedToAddAnExtraRow >= 0 Then
            ' This is when you need to add a row to the spreadsheet
            Dim rngresult As Excel.Range = ExcelWorkSheet.Rows(NeedToAddAnExtraRow)
            rngresult.Insert(Excel.XlInsertShiftDirection.xlShiftDown)

        End If

        If NeedToPutInTemplate = True And NeedToPutInPipeData >= 0 Then
            ' When the template row text is not numeric, no template is pasted, and values go into
            ' the row as it stands.
            If Check_Numeric(txtTemplateRow.Text) = True Then
                Dim rng As Excel.Range = ExcelWorkSheet.Rows(NeedToPutInPipeData)
                TemplateRange.Copy(rng)
            End If
        End If

        ' Step 2) Now put in the data from the pipe.
        ' --------------------------------------------


        ' Find the pipe diameter units.  
        ' It seems to switch between DISP_UNIT_DISTANCE and DISP_UNIT_LARGEDISTANCE even for just metric or just english
        Dim PipeCounter As Integer
        ' The last matching record wins for both the unit text and the shape. If no record
        ' matches, TempUnitString stays unset and ShapeType stays "circular".
        For PipeCounter = 0 To currentpipe.ExportPipeGroup(0).pipeAeccObj.PartDataRecord.Count - 1
            Dim TempRecord As AeccPartDataField
            TempRecord = currentpipe.ExportPipeGroup(0).pipeAeccObj.PartDataRecord.Item(PipeCounter)
            If TempRecord.Context = 401 Then
                ' Diameter
                TempUnitString = TempRecord.Units
                ShapeType = "circular"
            End If
            If TempRecord.Context = 402 Or TempRecord.Context = 403 Then
                ' Width and Height
                TempUnitString = TempRecord.Units
                ShapeType = "rectangular"
            End If

        Next


        ' Write the pipe data
        ' Need to Check if the column is selected to be written to in the spread sheet

        ' Network Name

        If Check_Column(txtNetworkName) Then
            ' Each column setting holds a column reference that is joined to the row number, so
            ' "C" and 12 give the cell "C12".
            ColumnName = txtNetworkName & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, PipeNetwork.Name)
        End If

        ' Alignment name

        If Check_Column(txtAlignName) Then
            ColumnName = txtAlignName & CStr(NeedToPutInPipeData)
            ' When there is no alignment the cell is not touched, so in the update modes it keeps
            ' whatever it held before.
            If currentpipe.ExportPipeGroup(0).pipeAeccObj.Alignment IsNot Nothing Then
                SetExcelCell(ColumnName, currentpipe.ExportPipeGroup(0).pipeAeccObj.Alignment.Name)
            End If
        End If

        ' Pipe Name

        If Check_Column(txtPipeName) Then
            ColumnName = txtPipeName & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.Name)
        End If

        ' Description

        If Check_Column(txtDescription) Then
            ColumnName = txtDescription & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.ExportPipeGroup(0).pipeAeccObj.Description)
        End If

        ' Length

        If Check_Column(txtLength) Then
            ColumnName = txtLength & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.Length2D.ToString)
        End If


        ' Slope

        If Check_Column(txtSlope) Then
            ColumnName = txtSlope & CStr(NeedToPutInPipeData)
            SetExcelCellPercent(ColumnName, currentpipe.Slope.ToString)
        End If

        ' Diameter or Width and Height
        If ShapeType = "rectangular" Then
            ' less than 3 feet in diameter, sometimes returns as "m" or "mm", not sure why we need to test both
            If Check_Column(txtWidth) Then
                ColumnName = txtWidth & CStr(NeedToPutInPipeData)
                PipeInnerDiameter = currentpipe.InnerDiameterOrWidth
                ' Option Compare Text makes this test ignore case. For example, 0.3 in drawing
                ' units is written as 300 when the unit is "mm", and 1.5 is written as 18 when it
                ' is "inch". Any other unit text leaves the written value at 0.
                If TempUnitString = "mm" Then
                    PipeInnerDiameterUnit = PipeInnerDiameter * 1000
                End If
                If TempUnitString = "inch" Then
                    PipeInnerDiameterUnit = PipeInnerDiameter * 12
                End If
                SetExcelCell(ColumnName, PipeInnerDiameterUnit.ToString)
            End If
            If Check_Column(txtHeight) Then
                ColumnName = txtHeight & CStr(NeedToPutInPipeData)
                PipeInnerHeight = currentpipe.InnerHeight
                If TempUnitString = "mm" Then
                    PipeInnerHeightUnit = PipeInnerHeight * 1000
                End If
                If TempUnitString = "inch" Then
                    PipeInnerHeightUnit = PipeInnerHeight * 12
                End If
                SetExcelCell(ColumnName, PipeInnerHeightUnit.ToString)
            End If
        Else
            ' less than 3 feet in diameter, sometimes returns as "m" or "mm", not sure why we need to test both

            If Check_Column(txtDiameter) Then
                ColumnName = txtDiameter & CStr(NeedToPutInPipeData)
                PipeInnerDiameter = currentpipe.InnerDiameterOrWidth
                If TempUnitString = "mm" Then
                    PipeInnerDiameterUnit = PipeInnerDiameter * 1000
                End If
                If TempUnitString = "inch" Then
                    PipeInnerDiameterUnit = PipeInnerDiameter * 12
                End If
                SetExcelCell(ColumnName, PipeInnerDiameterUnit.ToString)
            End If
        End If

        ' Part Family

        If Check_Column(txtPartFamily) Then
            ColumnName = txtPartFamily & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.PartFamily.Name)
        End If

        ' Thickness

        If Check_Column(txtThickness) Then
            ColumnName = txtThickness & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.WallThickness.ToString)
        End If

        ' Start Invert

        If Check_Column(txtStartInvert) Then
            ColumnName = txtStartInvert & CStr(NeedToPutInPipeData)
            ' The offset is half the inner height for a rectangular pipe and half the inner
            ' diameter otherwise, in drawing units. For example, a centre Z of 100.45 with a
            ' diameter of 0.3 gives an invert of 100.30.
            Dim PipeInvert As Double = currentpipe.StartPoint.Z - If(ShapeType = "rectangular", currentpipe.InnerHeight, currentpipe.InnerDiameterOrWidth) / 2
            SetExcelCell(ColumnName, PipeInvert.ToString)
        End If

        ' End Invert

        If Check_Column(txtEndInvert) Then
            ColumnName = txtEndInvert & CStr(NeedToPutInPipeData)
            Dim PipeInvert As Double = currentpipe.EndPoint.Z - If(ShapeType = "rectangular", currentpipe.InnerHeight, currentpipe.InnerDiameterOrWidth) / 2
            SetExcelCell(ColumnName, PipeInvert.ToString)
        End If

        ' HGL Up

        If Check_Column(txtHGLUp) Then
            ColumnName = txtHGLUp & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.HGLUp.ToString)
        End If

        ' HGL Down

        If Check_Column(txtHGLDown) Then
            ColumnName = txtHGLDown & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.HGLDown.ToString)
        End If

        ' EGL Up

        If Check_Column(txtPipeEGLUp) Then
            ColumnName = txtPipeEGLUp & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.EGLUp.ToString)
        End If

        ' EGL Down

        If Check_Column(txtPipeEGLDown) Then
            ColumnName = txtPipeEGLDown & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.EGLDown.ToString)
        End If

        ' Handle

        If Check_Column(txtHandle) Then
            ColumnName = txtHandle & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.Handle.ToString)
        End If

        ' Bedding

        If Check_Column(txtBedding) Then
            ColumnName = txtBedding & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.Bedding)
        End If

        ' Flowrate

        If Check_Column(txtFlowRate) Then
            ColumnName = txtFlowRate & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.FlowRate)
        End If

        ' Deflection Angle

        If Check_Column(txtDeflectionAngle) Then
            ColumnName = txtDeflectionAngle & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.DeflectionAngle.ToString)
        End If

        ' Pipe User Defined Property 1 to 4

        If Check_Column(txtPipeUDP1) = True And txtPipeUDP1Name <> "" Then
            ColumnName = txtPipeUDP1 & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.GetUDP(txtPipeUDP1Name, True))
        End If

        If Check_Column(txtPipeUDP2) = True And txtPipeUDP2Name <> "" Then
            ColumnName = txtPipeUDP2 & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.GetUDP(txtPipeUDP2Name, True))
        End If

        If Check_Column(txtPipeUDP3) = True And txtPipeUDP3Name <> "" Then
            ColumnName = txtPipeUDP3 & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.GetUDP(txtPipeUDP3Name, True))
        End If

        If Check_Column(txtPipeUDP4) = True And txtPipeUDP4Name <> "" Then
            ColumnName = txtPipeUDP4 & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.GetUDP(txtPipeUDP4Name, True))
        End If

        ' Min Cover

        If Check_Column(txtPipeMinCover) Then
            ColumnName = txtPipeMinCover & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.MinCover.ToString)
        End If

        ' Max Cover

        If Check_Column(txtPipeMaxCover) Then
            ColumnName = txtPipeMaxCover & CStr(NeedToPutInPipeData)
            SetExcelCell(ColumnName, currentpipe.MaxCover.ToString)
        End If

        ' Find the total UDPS moving upstream of this pipe, set any value to ""
        ' ====================================================================================================================

        Dim UDPTotalValues As New UDPTotals

        ' Upstream totals are gathered only from pipes in listOfPipesSelected.
        Dim HighStructure As AeccStructure = currentpipe.GetHighStructure
        UDPTotalValues = GetFlowsToCurrentPipeHighStructure(currentpipe, listOfPipesSelected, HighStructure)

        ' Write out Pipe UDP Totals to excel
        ' ===================================================================================================================

        ' Pipe UDPTotalPipeUDP1 to 4

        If Check_Column(txtPipeUDPTotal1) = True And txtPipeUDPTotal1Name <> "" Then
            ColumnName = txtPipeUDPTotal1 & CStr(NeedToPutInPipeData)
            ' The pipe's own UDP is added on top of the upstream sum. For example, an upstream
            ' 12.5 plus an own 2.5 is written as 15.
            UDPTotalValues.UDPTotalPipeUDPValue1 += currentpipe.GetUDP(txtPipeUDPTotal1Name, True).ToDouble
            SetExcelCell(ColumnName, UDPTotalValues.UDPTotalPipeUDPValue1.ToString)
        End If

        If Check_Column(txtPipeUDPTotal2) = True And txtPipeUDPTotal2Name <> "" Then
            ColumnName = txtPipeUDPTotal2 & CStr(NeedToPutInPipeData)
            UDPTotalValues.UDPTotalPipeUDPValue2 += currentpipe.GetUDP(txtPipeUDPTotal2Name, True).ToDouble
            SetExcelCell(ColumnName, UDPTotalValues.UDPTotalPipeUDPValue2.ToString)
        End If

        If Check_Column(txtPipeUDPTotal3) = True And txtPipeUDPTotal3Name <> "" Then
            ColumnName = txtPipeUDPTotal3 & CStr(NeedToPutInPipeData)
            UDPTotalValues.UDPTotalPipeUDPValue3 += currentpipe.GetUDP(txtPipeUDPTotal3Name, True).ToDouble
            SetExcelCell(ColumnName, UDPTotalValues.UDPTotalPipeUDPValue3.ToString)
        End If

        If Check_Column(txtPipeUDPTotal4) = True And txtPipeUDPTotal4Name <> "" Then
            ColumnName = txtPipeUDPTotal4 & CStr(NeedToPutInPipeData)
            UDPTotalValues.UDPTotalPipeUDPValue4 += currentpipe.GetUDP(txtPipeUDPTotal4Name, True).ToDouble
            SetExcelCell(ColumnName, UDPTotalValues.UDPTotalPipeUDPValue4.ToString)
        End If

        ' Get Manhole Information
        '------------------------

        ' Write the Start Structure (Manhole) Information

        Dim TempStructure As AeccStructure
        Dim TempEndStructure As AeccStructure

        TempStructure = currentpipe.StartStructure
        ' Without a start structure none of its cells are written. In the update modes those cells
        ' keep their old values.
        If TempStructure IsNot Nothing Then
            If Check_Column(txtSMName) Then
                ColumnName = txtSMName & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, TempStructure.Name)
            End If

            ' Diameter
            ' Diameter works for circular structures only

            If Check_Column(txtSMDiameter) Then
                ColumnName = txtSMDiameter & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, CType(TempStructure.StructureInnerDiameterOrWidth, String))
            End If

            ' Rim
            If Check_Column(txtSMRim) Then
                ColumnName = txtSMRim & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, TempStructure.RimElevation.ToString)
            End If

            ' Sump
            If Check_Column(txtSMSump) Then
                ColumnName = txtSMSump & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, TempStructure.SumpDepth.ToString)
            End If

            ' Manhole UDP 1 to 4

            If Check_Column(txtSMUDP1) = True And txtMUDP1name <> "" Then
                ColumnName = txtSMUDP1 & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, TempStructure.GetUdpProperty(txtMUDP1name))
            End If

            If Check_Column(txtSMUDP2) = True And txtMUDP2name <> "" Then
                ColumnName = txtSMUDP2 & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, TempStructure.GetUdpProperty(txtMUDP2name))
            End If

            If Check_Column(txtSMUDP3) = True And txtMUDP3name <> "" Then
                ColumnName = txtSMUDP3 & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, TempStructure.GetUdpProperty(txtMUDP3name))
            End If

            If Check_Column(txtSMUDP4) = True And txtMUDP4name <> "" Then
                ColumnName = txtSMUDP4 & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, TempStructure.GetUdpProperty(txtMUDP4name))
            End If

        End If


        ' Write End Structure Information

        TempEndStructure = currentpipe.EndStructure

        If TempEndStructure IsNot Nothing Then
            If Check_Column(txtEMName) Then
                ColumnName = txtEMName & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, TempEndStructure.Name)
            End If


            ' Diameter
            If Check_Column(txtEMDiameter) Then
                ColumnName = txtEMDiameter & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, CType(TempEndStructure.StructureInnerDiameterOrWidth, String))
            End If

            ' Rim
            If Check_Column(txtEMRim) Then
                ColumnName = txtEMRim & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, TempEndStructure.RimElevation.ToString)
            End If

            ' Sump
            If Check_Column(txtEMSump) Then
                ColumnName = txtEMSump & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, TempEndStructure.SumpDepth.ToString)
            End If

            ' Manhole UDP 1 to 4

            If Check_Column(txtEMUDP1) = True And txtMUDP1name <> "" Then
                ColumnName = txtEMUDP1 & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, TempEndStructure.GetUdpProperty(txtMUDP1name))
            End If

            If Check_Column(txtEMUDP2) = True And txtMUDP2name <> "" Then
                ColumnName = txtEMUDP2 & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, TempEndStructure.GetUdpProperty(txtMUDP2name))
            End If

            If Check_Column(txtEMUDP3) = True And txtMUDP3name <> "" Then
                ColumnName = txtEMUDP3 & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, TempEndStructure.GetUdpProperty(txtMUDP3name))
            End If

            If Check_Column(txtEMUDP4) = True And txtMUDP4name <> "" Then
                ColumnName = txtEMUDP4 & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, TempEndStructure.GetUdpProperty(txtMUDP4name))
            End If

        End If

        'Write the UDP Totals from the Start and End Structure

        If HighStructure Is TempStructure Then

            WriteStartManholeTotalUDP(TempStructure, NeedToPutInPipeData, HighStructure, UDPTotalValues)
            WriteEndManholeTotalUDP(TempEndStructure, NeedToPutInPipeData, HighStructure, UDPTotalValues)
        Else
            ' Get the structure with a higher Z value and send that one to upsteam side, the second one to the downstream side.
            WriteEndManholeTotalUDP(TempEndStructure, NeedToPutInPipeData, HighStructure, UDPTotalValues)
            WriteStartManholeTotalUDP(TempStructure, NeedToPutInPipeData, HighStructure, UDPTotalValues)

        End If


        ' The factor is close to 1/43560. For example, 43,560 ft² × 0.000022956 ≈ 0.99996 ac. Any
        ' MetricOrImperial value other than "imperial" is treated as metric.
        Dim AreaConvertionFactor As Double

        If MetricOrImperial = "imperial" Then
            'Convert from ft2 to ac
            AreaConvertionFactor = 0.000022956
        Else
            ' Convert from m2 to ha
            AreaConvertionFactor = 0.0001
        End If
        ' Find Keys defined in the Pipe XDATA
        '-------------------------------------------

        Const AppName As String = "LDS_PIPE" ' Xdata App name to retrieve Pipe Areas, Hangle and Coefficents

        'This part seems a little messy and confusing, but trying to get everything to work in the legacy template

        Dim PipeAppName As Object
        Dim PipeXdata As Object

        currentpipe.ExportPipeGroup(0).pipeAeccObj.GetXData(AppName, PipeAppName, PipeXdata)

        Dim CurrentObjId As ObjectId ' This holds the objectID of any entity that has a Hangle add-in key value
        Dim OptionalValues = New PipeImportExportOptionalValues
        Dim ReturnACLength As Double
        Dim CoeffACLength As Double = 0
        Dim PeopleACLength As Double = 0
        Dim PeopleACLength_All As Double = 0
        Dim AreaName_All As String
        Dim Ppha_All As Double = 0

        ' DirectCast throws unless the XData is an Object array. Nothing passes through and skips
        ' this whole section, so the area, name, coefficient and PPHA cells keep their previous
        ' contents.
        Dim myValues As Object() = DirectCast(PipeXdata, Object())

        ' Values after index 0 are read as handle/value pairs at (1,2), (3,4) and so on up to
        ' (9,10). Any value past index 10 is ignored. With a length of 2, no pair is read, yet the
        ' total-area and area-name columns are still written.
        If myValues IsNot Nothing AndAlso myValues.Length > 1 Then

            If myValues.Length >= 3 Then
                ' The same OptionalValues instance is passed for every pair. Areas are converted
                ' before being summed. For example, 25,000 m² at 0.0001 gives 2.5 ha.
                ReturnACLength = Util.GetAreaFromPlineHangle(myValues(1).ToString, CurrentObjId, OptionalValues, myValues(2)) * AreaConvertionFactor
                ' for the total area
                PeopleACLength_All += ReturnACLength
                ' for the weighted coefficent
                CoeffACLength += ReturnACLength * OptionalValues.Coeff
                ' for the total people
                PeopleACLength += OptionalValues.People
                ' for the tributary area names
                AreaName_All = OptionalValues.AreaName
                ' for the PPHA in an Area * PPHA value pair
                Ppha_All += ReturnACLength * OptionalValues.Ppha
            End If

            If myValues.Length >= 5 Then
                ReturnACLength = Util.GetAreaFromPlineHangle(myValues(3).ToString, CurrentObjId, OptionalValues, myValues(4)) * AreaConvertionFactor
                ' for the total area
                PeopleACLength_All += ReturnACLength
                ' for the weighted coefficent
                CoeffACLength += ReturnACLength * OptionalValues.Coeff
                ' for the total people
                PeopleACLength += OptionalValues.People
                ' for the tributary area names
                AreaName_All = AreaName_All & " , " & OptionalValues.AreaName
                ' for the PPHA in an Area * PPHA value pair
                Ppha_All += ReturnACLength * OptionalValues.Ppha
            End If

            If myValues.Length >= 7 Then
                ReturnACLength = Util.GetAreaFromPlineHangle(myValues(5).ToString, CurrentObjId, OptionalValues, myValues(6)) * AreaConvertionFactor
                ' for the total area
                PeopleACLength_All += ReturnACLength
                ' for the weighted coefficent
                CoeffACLength += ReturnACLength * OptionalValues.Coeff
                ' for the total people
                PeopleACLength += OptionalValues.People
                ' for the tributary area names
                AreaName_All = AreaName_All & " , " & OptionalValues.AreaName
                ' for the PPHA in an Area * PPHA value pair
                Ppha_All += ReturnACLength * OptionalValues.Ppha
            End If

            If myValues.Length >= 9 Then
                ReturnACLength = Util.GetAreaFromPlineHangle(myValues(7).ToString, CurrentObjId, OptionalValues, myValues(8)) * AreaConvertionFactor
                ' for the total area
                PeopleACLength_All += ReturnACLength
                ' for the weighted coefficent
                CoeffACLength += ReturnACLength * OptionalValues.Coeff
                ' for the total people
                PeopleACLength += OptionalValues.People
                ' for the tributary area names
                AreaName_All = AreaName_All & " , " & OptionalValues.AreaName
                ' for the PPHA in an Area * PPHA value pair
                Ppha_All += ReturnACLength * OptionalValues.Ppha
            End If

            If myValues.Length >= 11 Then
                ReturnACLength = Util.GetAreaFromPlineHangle(myValues(9).ToString, CurrentObjId, OptionalValues, myValues(10)) * AreaConvertionFactor
                ' for the total area
                PeopleACLength_All += ReturnACLength
                ' for the weighted coefficent
                CoeffACLength += ReturnACLength * OptionalValues.Coeff
                ' for the total people
                PeopleACLength += OptionalValues.People
                ' for the tributary area names
                AreaName_All = AreaName_All & " , " & OptionalValues.AreaName
                ' for the PPHA in an Area * PPHA value pair
                Ppha_All += ReturnACLength * OptionalValues.Ppha
            End If

            ' Write Totals, Tributary Name, Coefficent and PPHA
            '==================================================

            'Write the Total Area Value in hectare
            '------------------------------------
            If Check_Column(txtTotalArea) Then
                ColumnName = txtTotalArea & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, PeopleACLength_All.ToString)
            End If

            'Write the Tributary Area Name when the area is inside the selection set
            '------------------------------------------------------------------------

            If Check_Column(txtAreaName) Then
                ColumnName = txtAreaName & CStr(NeedToPutInPipeData)
                SetExcelCell(ColumnName, AreaName_All)
            End If


            'Write the Coefficent / Number of People per Hectare Total 
            '--------------------------------------------------------
            If Check_Column(txtCoefficent) And PeopleACLength_All > 0 Then
                ColumnName = txtCoefficent & CStr(NeedToPutInPipeData)
                If CoeffACLength > 0 Then

                    ' "0.####" keeps at most four decimals, so 0.61234 is written as "0.6123".
                    SetExcelCell(ColumnName, String.Format("{0:0.####}", CoeffACLength / PeopleACLength_All))

                ElseIf PeopleACLength > 0 Then
                    SetExcelCell(ColumnName, PeopleACLength.ToString)
                End If
            End If

            'Write the Total Area PPHA in an Area(ac) * PPHA value pair
            '--------------------------------------------------------
            If Check_Column(txtPPHA) And PeopleACLength_All > 0 And Ppha_All > 0 Then
                ColumnName = txtPPHA & CStr(NeedToPutInPipeData)

                SetExcelCell(ColumnName, String.Format("{0:0.####}", Ppha_All / PeopleACLength_All))

            End If
        End If ' myValues


        'At every pipe increment the row counter
        If cboExportProcess.SelectedIndex = 0 Or cboExportProcess.SelectedIndex = 1 Or cboExportProcess.SelectedIndex = 2 Or cboExportProcess.SelectedIndex = 4 Then
            ' The row counter advances in mode 4 even when an existing row was updated in place.
            ' It does not advance in mode 3.
            CurrentExcelRow += 1
        End If

NextPass:

    End Sub

    ''' <summary>
    ''' Writes the start structure's UDP totals. Its own UDP value is added only when it is not the
    ''' high structure, because that value is already in the upstream totals. The column is written
    ''' either way.
    ''' </summary>
    Private Sub WriteStartManholeTotalUDP(ByRef TempStructure As AeccStructure, ByRef WhereToPutPipeData As Integer, ByRef HighStructure As AeccStructure, ByRef udpTotalValues As UDPTotals)

        'Upstream values will be pulled from the TempStructure 
        'If the UpstreamStructure name is equal to the TempStructure name, then get out of the Function
        'IF they are aqual, then do not add the value to avoid double counting

        Dim ColumnName As String
        Dim HighStructureName As String

        ' With no high structure the name is "", so the start structure's value is always added.
        If HighStructure IsNot Nothing Then
            HighStructureName = HighStructure.Name
        Else
            HighStructureName = ""
        End If

        If TempStructure IsNot Nothing Then

            If Check_Column(txtSMUDPTotal1) = True And txtMUDP1name <> "" Then
                ColumnName = txtSMUDPTotal1 & CStr(WhereToPutPipeData)
                ' This is a name comparison, and it ignores case because of Option Compare Text.
                ' Two structures sharing a name count as the same structure here.
                If TempStructure.Name <> HighStructureName Then
                    udpTotalValues.UDPTotalStructureUDPValue1 += TempStructure.GetUdpProperty(txtMUDP1name).ToDouble
                End If
                SetExcelCell(ColumnName, udpTotalValues.UDPTotalStructureUDPValue1.ToString)
            End If

            If Check_Column(txtSMUDPTotal2) = True And txtMUDP2name <> "" Then
                ColumnName = txtSMUDPTotal2 & CStr(WhereToPutPipeData)
                If TempStructure.Name <> HighStructureName Then
                    udpTotalValues.UDPTotalStructureUDPValue2 += TempStructure.GetUdpProperty(txtMUDP2name).ToDouble
                End If
                SetExcelCell(ColumnName, udpTotalValues.UDPTotalStructureUDPValue2.ToString)
            End If

            If Check_Column(txtSMUDPTotal3) = True And txtMUDP3name <> "" Then
                ColumnName = txtSMUDPTotal3 & CStr(WhereToPutPipeData)
                If TempStructure.Name <> HighStructureName Then
                    ' Only add the UpstreamStructure to avoid a double count
                    udpTotalValues.UDPTotalStructureUDPValue3 += TempStructure.GetUdpProperty(txtMUDP3name).ToDouble
                End If
                SetExcelCell(ColumnName, udpTotalValues.UDPTotalStructureUDPValue3.ToString)
            End If

            If Check_Column(txtSMUDPTotal4) = True And txtMUDP4name <> "" Then
                ColumnName = txtSMUDPTotal4 & CStr(WhereToPutPipeData)
                If TempStructure.Name <> HighStructureName Then
                    ' Only add the UpstreamStructure to avoid a double count
                    udpTotalValues.UDPTotalStructureUDPValue4 += TempStructure.GetUdpProperty(txtMUDP4name).ToDouble
                End If
                SetExcelCell(ColumnName, udpTotalValues.UDPTotalStructureUDPValue4.ToString)
            End If
        End If

    End Sub

End Class
