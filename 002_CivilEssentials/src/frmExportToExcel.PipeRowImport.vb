' Writes one worksheet row back onto a Civil 3D pipe and its two end structures. The row is
' CurrentExcelRow and the columns are the letters held in the form's text fields, each guarded by
' Check_Column, and a property is changed only where the sheet differs from it. A changed part
' family or inner size resizes the pipe through the shared PipeNtwrkPartValues, which is built
' once on first need. PipeSizeReplacements remembers sizes the user mapped by hand so later rows
' reuse them. Inverts, HGL and EGL values, bedding, flow rate and UDPs follow, then the start and
' end structures, then an optional sump check across the pipe's group.
Imports Autodesk.AECC.Interop
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Microsoft.Office.Interop
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices


Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CurrentExcelRow must already point at this pipe's row before the call. Size work comes first
    ''' because the inverts further down use the inner height read after any resize. Empty or
    ''' non-numeric cells leave most properties as they are, but description, bedding, flow rate and
    ''' structure UDPs are written even when the cell is empty.
    ''' </summary>
    Private Sub ImportASinglePipe_Step2(currentpipe As PipeImportExportItem)

        Dim currentstruct As Pipe.AeccStructure
        Dim excelrange As Excel.Range
        Dim excelcellname As String
        Dim partfamilytag As String = ""
        Dim pipeprop As String = ""
        ' Defaults to circular; the part data loop below can switch it to rectangular.
        Dim pipetype = "circular"
        Dim pipediaorwidth As Double
        Dim pipeheight As Double
        Dim partfamilyused As String
        Dim currentpipediaorwidth As Double
        Dim pipeprop_inches_diamet As Double
        Dim currentpipeheight As Double
        Dim pipeprop_inches_height As Double
        Dim bresizepipe As Boolean
        Dim pipepartfamily As Pipe.AeccPartDataField
        Dim mypartfamily As Pipe.AeccPartFamily
        Dim numfields As Integer
        Dim currentpartfamilyguid As String
        Dim frmNewPartSize As frmPartSizes
        Dim desired_part_size As Decimal

        'add to the list of pipes
        For Each item In currentpipe.ExportPipeGroup
            ' Each pipe of the group is recorded once in the form-wide SelectedPipes list, so a
            ' pipe that shares a group with an earlier row adds no duplicates.
            If Not SelectedPipes.Contains(item) Then
                SelectedPipes.Add(item)
            End If
        Next

        excelrange = ExcelWorkSheet.Rows(CurrentExcelRow)

        'get the part family and the units of the pipe's size from its part data
        numfields = currentpipe.PartDataRecord.Count - 1
        ' Scans every part data field: context 208 supplies the family tag, 401 takes the size
        ' units and marks the pipe circular, and 402 or 403 take the units and mark it
        ' rectangular. Later fields overwrite earlier ones, so if both kinds appear the last match
        ' sets pipetype and pipeprop.
        For i = 0 To numfields
            pipepartfamily = currentpipe.PartDataRecord.Item(i)
            If pipepartfamily.Context = 208 Then
                partfamilytag = pipepartfamily.Tag.ToString
            End If
            If pipepartfamily.Context = 401 Then
                pipeprop = pipepartfamily.Units
                pipetype = "circular"
            End If
            If pipepartfamily.Context = 402 Or pipepartfamily.Context = 403 Then
                pipeprop = pipepartfamily.Units
                pipetype = "rectangular"
            End If
        Next

        'See if the part family or size must be replaced.
        bresizepipe = False

        ' A family column naming a different family starts a search of the network's reference
        ' part list, limited to pipe-domain families; a match supplies the new family Guid and
        ' flags a resize. When several families share the name the last one wins, because the loop
        ' does not stop early.
        If Check_Column(txtPartFamily) Then
            excelcellname = txtPartFamily & CurrentExcelRow
            partfamilyused = ExcelWorkSheet.Range(excelcellname).Value
            ' A blank family cell becomes the empty string, which differs from the pipe's family
            ' name, so the search runs, finds nothing and the current family is kept.
            If String.IsNullOrEmpty(partfamilyused) Then partfamilyused = ""
            If currentpipe.PartFamily.Name <> partfamilyused Then
                'find the Guid of the partFamilyused

                With PipeNetwork.ReferencePartList
                    For i = 0 To .Count - 1
                        mypartfamily = .Item(i)
                        If mypartfamily.Domain = Pipe.AeccPipeNetworkDomain.aeccDomPipe Then
                            If mypartfamily.Name = partfamilyused Then
                                currentpartfamilyguid = mypartfamily.Guid
                                bresizepipe = True
                            End If
                        End If
                    Next
                    ' In VB an unassigned string compares equal to "", so when no family matched
                    ' the pipe keeps its own family Guid and bresizepipe stays False.
                    If currentpartfamilyguid = "" Then
                        currentpartfamilyguid = currentpipe.PartFamily.Guid
                    End If
                End With
            Else
                currentpartfamilyguid = currentpipe.PartFamily.Guid
            End If
        Else
            currentpartfamilyguid = currentpipe.PartFamily.Guid
        End If

        ' Scale passed to the width resize; it stays 1 unless the units below are mm or inch, and
        ' also whenever the size does not come from the sheet.
        Dim dUnitCheck As Integer = 1
        ' And binds tighter than Or in VB, so this reads as (diameter column and circular) or
        ' (width and height columns and rectangular). The same test is used after the resize. An
        ' empty or non-numeric size cell counts as no size column, so the pipe keeps its size.
        Dim sizeFromSheet As Boolean = Check_Column(txtDiameter) And pipetype = "circular" AndAlso IsNumeric(ExcelWorkSheet.Range(txtDiameter & CurrentExcelRow).Value) Or Check_Column(txtWidth) And Check_Column(txtHeight) And pipetype = "rectangular" AndAlso IsNumeric(ExcelWorkSheet.Range(txtWidth & CurrentExcelRow).Value) AndAlso IsNumeric(ExcelWorkSheet.Range(txtHeight & CurrentExcelRow).Value)
        If sizeFromSheet Then

            'get the diameter/width and height of the pipe from the excel file
            If pipetype = "circular" Then
                excelcellname = txtDiameter & CurrentExcelRow
                ' A circular pipe uses the one diameter for both width and height, so the height
                ' resize later receives the same value.
                pipediaorwidth = CDbl(ExcelWorkSheet.Range(excelcellname).Value)
                pipeheight = pipediaorwidth
            ElseIf pipetype = "rectangular" Then
                excelcellname = txtWidth & CurrentExcelRow
                pipediaorwidth = ExcelWorkSheet.Range(excelcellname).Value
                excelcellname = txtHeight & CurrentExcelRow
                pipeheight = CDbl(ExcelWorkSheet.Range(excelcellname).Value)
            End If

            'get the pipe's width/diameter and height
            'and see if it needs to be resized
            currentpipediaorwidth = currentpipe.InnerDiameterOrWidth
            currentpipeheight = currentpipe.InnerHeight

            ' The pipe's inner sizes are scaled into the part data units before comparing with the
            ' sheet: with mm an inner diameter of 0.3 becomes 300, so a sheet value of 300 needs
            ' no resize. For any other unit text both scaled values stay 0, and the sheet size is
            ' compared against 0.
            If pipeprop = "mm" Then
                dUnitCheck = 1000
                pipeprop_inches_diamet = currentpipediaorwidth * 1000.0
                pipeprop_inches_height = currentpipeheight * 1000.0
            End If

            If pipeprop = "inch" Then
                dUnitCheck = 12
                pipeprop_inches_diamet = currentpipediaorwidth * 12.0
                pipeprop_inches_height = currentpipeheight * 12.0
            End If

            'See if the size to import is different from the pipe size

            desired_part_size = CDec(pipediaorwidth)
            ' The sheet value, in part data units, is the target handed to the width resize
            ' further down.
            If Not pipediaorwidth.ApproximatelyEquals(pipeprop_inches_diamet) Then
                bresizepipe = True
            End If

            ' Height matters only for rectangular pipes; a circular pipe's height equals its
            ' diameter, which was just tested.
            If Not pipeheight.ApproximatelyEquals(pipeprop_inches_height) And pipetype = "rectangular" Then
                bresizepipe = True
            End If

        Else
            ' Without a size from the sheet only a family change reaches the resize, so the target
            ' is the current inner size, unscaled, with dUnitCheck left at 1 and pipeheight left
            ' at 0.
            desired_part_size = CDec(currentpipe.InnerDiameterOrWidth)
        End If

        If bresizepipe Then
            Try
                ' The part values object is built once and kept on the form for later rows and for
                ' the structure resizes below; the status text plus DoEvents lets the label paint
                ' before construction runs.
                If PipeNtwrkPartValues Is Nothing Then
                    lblStatus.Text = "Please wait .... setting up..."
                    System.Windows.Forms.Application.DoEvents()
                    PipeNtwrkPartValues = New PipeNetworkPartValues
                    lblStatus.Text = ""
                End If

                ' Height is applied before width, both with the chosen family Guid; the width call
                ' also receives the shared part values and the unit scale.
                currentpipe.ResizeByInnerHeight(currentpartfamilyguid, pipeheight, True)
                currentpipe.ResizeByInnerDiaOrWidth(currentpartfamilyguid, Convert.ToDouble(desired_part_size), True, PipeNtwrkPartValues, dUnitCheck)

                ' After a sheet-driven resize the new inner size is rescaled the same way and
                ' checked again, since the family may not offer the exact size asked for.
                If sizeFromSheet Then

                    currentpipediaorwidth = currentpipe.InnerDiameterOrWidth
                    currentpipeheight = currentpipe.InnerHeight

                    If pipeprop = "mm" Then
                        pipeprop_inches_diamet = currentpipediaorwidth * 1000.0
                        pipeprop_inches_height = currentpipeheight * 1000.0
                    End If

                    If pipeprop = "inch" Then
                        pipeprop_inches_diamet = currentpipediaorwidth * 12.0
                        pipeprop_inches_height = currentpipeheight * 12.0
                    End If

                    ' When the width still misses, a size the user mapped on an earlier row is
                    ' reused if its SizeToUse matches this sheet value; otherwise the user picks a
                    ' family and size in a dialog.
                    If Not pipeprop_inches_diamet.ApproximatelyEquals(pipediaorwidth) Then
                        Dim pipesizeitem As SavedPartSizeItem = Nothing

                        For Each size In PipeSizeReplacements
                            If pipediaorwidth.ApproximatelyEquals(size.SizeToUse) Then
                                pipesizeitem = size
                                Exit For
                            End If
                        Next
                        If pipesizeitem IsNot Nothing Then
                            currentpipe.SwapPartFamilyAndSize(pipesizeitem.PartFamily.ObjId, pipesizeitem.PartSize.ObjId)
                        Else
                            Dim msgString = "Pipe size not found: " & currentpipe.Name & Environment.NewLine & "Desired Pipe Size: " & pipediaorwidth
                            ' The dialog is limited to pipe sizes from the shared part list items,
                            ' and its message names the pipe and the desired size.
                            frmNewPartSize = New frmPartSizes(msgString, PipeNtwrkPartValues.PartListItems, False, frmPartSizes.PartSizeRequired.PipeOnly, HelpTopic)
                            AcadApp.ShowModalDialog(frmNewPartSize)

                            ' Cancelling leaves the pipe as the resize calls left it. On OK the
                            ' chosen family and size are swapped in, and if the reuse option was
                            ' ticked the choice is saved so later rows with the same sheet size
                            ' skip the dialog.
                            If frmNewPartSize.DialogResult = Windows.Forms.DialogResult.OK Then
                                Dim samepipeitem As New SavedPartSizeItem
                                samepipeitem.PartFamily = frmNewPartSize.PipeFamilyToUse
                                samepipeitem.PartList = frmNewPartSize.PartListNameToUse
                                samepipeitem.PartSize = frmNewPartSize.PipeSizeToUse
                                samepipeitem.SizeToUse = pipediaorwidth
                                If frmNewPartSize.UseForNextFoundSize Then
                                    PipeSizeReplacements.Add(samepipeitem)
                                End If
                                currentpipe.SwapPartFamilyAndSize(samepipeitem.PartFamily.ObjId, samepipeitem.PartSize.ObjId)
                            End If
                            frmNewPartSize.Dispose()

                        End If
                    ElseIf Not pipeprop_inches_height.ApproximatelyEquals(pipeheight) Then
                        ' The width matched but the height did not; the pipe is left as it is and
                        ' the user is only warned.
                        MsgBox("Pipe " & currentpipe.Name & " had problems. The height is less than what is in the excel file. You may have to adjust this manually.")
                    End If
                End If

            Catch ex As Exception
                ' Any failure in the resize steps, including the dialog path, is reported here and
                ' the import carries on with the remaining columns of this row.
                MsgBox("Could not resize Pipe: " & currentpipe.Name & ". The Excel Worksheet probably contains a pipe size that is too large.")
            End Try

        End If

        'Get the rest or the pipe properties from the excel file
        If Not chkUpdateDescription.Checked Then
            'get or the Pipe properties from the excel file
            If Check_Column(txtDescription) Then
                ' With the update option off the description is copied straight from the sheet.
                ' With it on the description becomes the part size name, but only for a pipe
                ' flagged for resize.
                excelcellname = txtDescription & CurrentExcelRow
                currentpipe.Description = ExcelWorkSheet.Range(excelcellname).Value
            End If
        Else
            If bresizepipe Then
                mypartfamily = currentpipe.PartFamily
                If Not mypartfamily Is Nothing Then
                    currentpipe.Description = currentpipe.PartSizeName
                End If
            End If
        End If

        ' Read after any resize so both inverts use the pipe's final inner height.
        currentpipeheight = currentpipe.InnerHeight
        ' The sheet holds the invert, while the point Z is set half the inner height above it: an
        ' invert of 100.0 and an inner height of 2.0 give Z 101.0. The exact compare skips the
        ' write when Z already matches.
        If Check_Column(txtStartInvert) Then
            excelcellname = txtStartInvert & CurrentExcelRow
            If IsNumeric(ExcelWorkSheet.Range(excelcellname).Value) Then
                If Not currentpipe.StartPoint.Z = CDbl(ExcelWorkSheet.Range(excelcellname).Value) + (currentpipeheight / 2) Then
                    currentpipe.SetStartPointZ(CDbl(ExcelWorkSheet.Range(excelcellname).Value) + (currentpipeheight / 2))
                End If
            End If
        End If


        If Check_Column(txtEndInvert) Then
            excelcellname = txtEndInvert & CurrentExcelRow
            If IsNumeric(ExcelWorkSheet.Range(excelcellname).Value) Then
                If Not currentpipe.EndPoint.Z = CDbl(ExcelWorkSheet.Range(excelcellname).Value) + (currentpipeheight / 2) Then
                    currentpipe.SetEndPointZ(CDbl(ExcelWorkSheet.Range(excelcellname).Value) + (currentpipeheight / 2))
                End If
            End If
        End If


        ' HGL and EGL values are written only when the cell is numeric and differs exactly from
        ' the pipe's current value.
        If Check_Column(txtHGLUp) Then
            excelcellname = txtHGLUp & CurrentExcelRow
            If IsNumeric(ExcelWorkSheet.Range(excelcellname).Value) Then
                If Not currentpipe.HGLUp = CDbl(ExcelWorkSheet.Range(excelcellname).Value) Then
                    currentpipe.HGLUp = CDbl(ExcelWorkSheet.Range(excelcellname).Value)
                End If
            End If
        End If

        If Check_Column(txtHGLDown) Then
            excelcellname = txtHGLDown & CurrentExcelRow
            If IsNumeric(ExcelWorkSheet.Range(excelcellname).Value) Then
                If Not currentpipe.HGLDown = CDbl(ExcelWorkSheet.Range(excelcellname).Value) Then
                    currentpipe.HGLDown = CDbl(ExcelWorkSheet.Range(excelcellname).Value)
                End If
            End If
        End If


        If Check_Column(txtPipeEGLUp) Then
            excelcellname = txtPipeEGLUp & CurrentExcelRow
            If IsNumeric(ExcelWorkSheet.Range(excelcellname).Value) Then
                If Not currentpipe.EGLUp = CDbl(ExcelWorkSheet.Range(excelcellname).Value) Then
                    currentpipe.EGLUp = CDbl(ExcelWorkSheet.Range(excelcellname).Value)
                End If
            End If
        End If

        If Check_Column(txtPipeEGLDown) Then
            excelcellname = txtPipeEGLDown & CurrentExcelRow
            If IsNumeric(ExcelWorkSheet.Range(excelcellname).Value) Then
                If Not currentpipe.EGLDown = CDbl(ExcelWorkSheet.Range(excelcellname).Value) Then
                    currentpipe.EGLDown = CDbl(ExcelWorkSheet.Range(excelcellname).Value)
                End If
            End If
        End If


        If Check_Column(txtBedding) Then
            excelcellname = txtBedding & CurrentExcelRow
            ' The cell is taken as text, and an empty cell is written as an empty string.
            currentpipe.Bedding = If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString)
        End If

        If Check_Column(txtFlowRate) Then
            excelcellname = txtFlowRate & CurrentExcelRow
            currentpipe.FlowRate = If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString)
        End If

        Dim sudpValue As String

        ' A pipe UDP column is used only when its UDP name is set too; an empty cell leaves that
        ' UDP untouched instead of clearing it.
        If Check_Column(txtPipeUDP1) And txtPipeUDP1Name <> "" Then
            excelcellname = txtPipeUDP1 & CurrentExcelRow
            If ExcelWorkSheet.Range(excelcellname).Value IsNot Nothing Then
                sudpValue = If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString)
                currentpipe.SetUDP(txtPipeUDP1Name, sudpValue)
            End If
        End If

        If Check_Column(txtPipeUDP2) And txtPipeUDP2Name <> "" Then
            excelcellname = txtPipeUDP2 & CurrentExcelRow
            If ExcelWorkSheet.Range(excelcellname).Value IsNot Nothing Then
                sudpValue = If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString)
                currentpipe.SetUDP(txtPipeUDP2Name, sudpValue)
            End If
        End If

        If Check_Column(txtPipeUDP3) And txtPipeUDP3Name <> "" Then
            excelcellname = txtPipeUDP3 & CurrentExcelRow
            If ExcelWorkSheet.Range(excelcellname).Value IsNot Nothing Then
                sudpValue = If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString)
                currentpipe.SetUDP(txtPipeUDP3Name, sudpValue)
            End If
        End If

        If Check_Column(txtPipeUDP4) And txtPipeUDP4Name <> "" Then
            excelcellname = txtPipeUDP4 & CurrentExcelRow
            If ExcelWorkSheet.Range(excelcellname).Value IsNot Nothing Then
                sudpValue = If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString)
                currentpipe.SetUDP(txtPipeUDP4Name, sudpValue)
            End If
        End If

        'Get the start structure
        currentstruct = currentpipe.StartStructure

        ' Structure columns are read only when the structure exists. currentpipe.Update is called
        ' only inside the two structure blocks, so a pipe with neither structure attached is not
        ' updated in this method.
        If currentstruct IsNot Nothing Then
            common.DebugProc.ddebug(1, String.Format("StartStructure:name={0},rimelev={1}, sump={2}",
                                    currentstruct.Name, currentstruct.RimElevation, currentstruct.SumpDepth))
            Dim dMHDiameter As Double
            Dim dcurrentstructrdiameter As Double

            ' A numeric diameter that differs from the structure's inner size is applied through
            ' the .NET Structure object, reached by converting the COM object to an ObjectId and
            ' opening it for write, with the shared part values as the size source.
            If Check_Column(txtSMDiameter) AndAlso IsNumeric(ExcelWorkSheet.Range(txtSMDiameter & CurrentExcelRow).Value) Then
                excelcellname = txtSMDiameter & CurrentExcelRow
                dMHDiameter = ExcelWorkSheet.Range(excelcellname).Value
                dcurrentstructrdiameter = currentstruct.StructureInnerDiameterOrWidth
                If Not dMHDiameter.ApproximatelyEquals(dcurrentstructrdiameter) Then
                    Dim oId As ObjectId = DBObject.FromAcadObject(currentstruct)
                    Dim oStructure As Autodesk.Civil.DatabaseServices.Structure = oId.GetObject(OpenMode.ForWrite)
                    oStructure.ResizeStructure(PipeNtwrkPartValues, dMHDiameter)
                End If
            End If

            If Check_Column(txtSMRim) Then
                excelcellname = txtSMRim & CurrentExcelRow
                If IsNumeric(ExcelWorkSheet.Range(excelcellname).Value) Then

                    ' Rim and sump are written only for numeric cells that differ exactly from the
                    ' current values; the debug lines log the old value, the cell and the result.
                    If Not CDbl(ExcelWorkSheet.Range(excelcellname).Value) = currentstruct.RimElevation Then
                        common.DebugProc.ddebug(1, String.Format("RimElevation:name={0},rimelev={1}, fromExcel={2}, cellName={3}",
                                           currentstruct.Name, currentstruct.RimElevation,
                                            ExcelWorkSheet.Range(excelcellname).Value, excelcellname))
                        currentstruct.RimElevation = ExcelWorkSheet.Range(excelcellname).Value
                        common.DebugProc.ddebug(1, String.Format("RimElevation-2:rimelev={0}",
                                          currentstruct.RimElevation))
                    End If
                End If
            End If

            If Check_Column(txtSMSump) Then
                excelcellname = txtSMSump & CurrentExcelRow
                If IsNumeric(ExcelWorkSheet.Range(excelcellname).Value) Then

                    If Not CDbl(ExcelWorkSheet.Range(excelcellname).Value) = currentstruct.SumpDepth Then
                        common.DebugProc.ddebug(1, String.Format("SumpDepth:name={0},sumpDepth={1}, fromExcel={2}, cellName={3}",
                                           currentstruct.Name, currentstruct.SumpDepth,
                                            ExcelWorkSheet.Range(excelcellname).Value, excelcellname))
                        currentstruct.SumpDepth = ExcelWorkSheet.Range(excelcellname).Value
                        common.DebugProc.ddebug(1, String.Format("SumpDepth-2:sumpDepth={0}",
                                          currentstruct.SumpDepth))
                    End If
                End If
            End If

            ' Start and end structure UDP columns share the names txtMUDP1name to txtMUDP4name. An
            ' empty cell compares as "" and can clear a UDP that holds a value, unlike the pipe
            ' UDPs above.
            If Check_Column(txtSMUDP1) And txtMUDP1name <> "" Then
                excelcellname = txtSMUDP1 & CurrentExcelRow
                If If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString) <> currentstruct.GetUdpProperty(txtMUDP1name) Then
                    currentstruct.SetUdpProperty(txtMUDP1name, If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString))
                End If
            End If

            If Check_Column(txtSMUDP2) And txtMUDP2name <> "" Then
                excelcellname = txtSMUDP2 & CurrentExcelRow
                If If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString) <> currentstruct.GetUdpProperty(txtMUDP2name) Then
                    currentstruct.SetUdpProperty(txtMUDP2name, If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString))
                End If
            End If

            If Check_Column(txtSMUDP3) And txtMUDP3name <> "" Then
                excelcellname = txtSMUDP3 & CurrentExcelRow
                If If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString) <> currentstruct.GetUdpProperty(txtMUDP3name) Then
                    currentstruct.SetUdpProperty(txtMUDP3name, If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString))
                End If
            End If

            If Check_Column(txtSMUDP4) And txtMUDP4name <> "" Then
                excelcellname = txtSMUDP4 & CurrentExcelRow
                If If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString) <> currentstruct.GetUdpProperty(txtMUDP4name) Then
                    currentstruct.SetUdpProperty(txtMUDP4name, If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString))
                End If
            End If

            common.DebugProc.ddebug(1, String.Format("name={0},rimelev={1}, sump={2}",
                            currentstruct.Name, currentstruct.RimElevation,
                             currentstruct.SumpDepth))
            ' The structure and the pipe are updated only after every edit to this structure is
            ' made.
            currentstruct.Update()
            currentpipe.Update()
        End If

        'Get the end structure
        currentstruct = currentpipe.EndStructure
        ' Same steps as for the start structure, using the EM columns and without the rim and sump
        ' debug logging.
        If currentstruct IsNot Nothing Then
            common.DebugProc.ddebug(1, String.Format("EndStructure:name={0},rimelev={1}, sump={2}",
                            currentstruct.Name, currentstruct.RimElevation,
                             currentstruct.SumpDepth))
            'Update Diameter
            Dim dMHDiameter As Double
            Dim dcurrentstructrdiameter As Double

            If Check_Column(txtEMDiameter) AndAlso IsNumeric(ExcelWorkSheet.Range(txtEMDiameter & CurrentExcelRow).Value) Then
                excelcellname = txtEMDiameter & CurrentExcelRow
                dMHDiameter = ExcelWorkSheet.Range(excelcellname).Value
                dcurrentstructrdiameter = currentstruct.StructureInnerDiameterOrWidth
                If Not dMHDiameter.ApproximatelyEquals(dcurrentstructrdiameter) Then
                    Dim oId As ObjectId = DBObject.FromAcadObject(currentstruct)
                    Dim oStructure As Autodesk.Civil.DatabaseServices.Structure = oId.GetObject(OpenMode.ForWrite)
                    oStructure.ResizeStructure(PipeNtwrkPartValues, dMHDiameter)
                End If
            End If

            If Check_Column(txtEMRim) Then
                excelcellname = txtEMRim & CurrentExcelRow
                If IsNumeric(ExcelWorkSheet.Range(excelcellname).Value) Then

                    If Not CDbl(ExcelWorkSheet.Range(excelcellname).Value) = currentstruct.RimElevation Then
                        currentstruct.RimElevation = ExcelWorkSheet.Range(excelcellname).Value
                    End If
                End If
            End If

            If Check_Column(txtEMSump) Then
                excelcellname = txtEMSump & CurrentExcelRow
                If IsNumeric(ExcelWorkSheet.Range(excelcellname).Value) Then

                    If Not CDbl(ExcelWorkSheet.Range(excelcellname).Value) = currentstruct.SumpDepth Then
                        currentstruct.SumpDepth = ExcelWorkSheet.Range(excelcellname).Value
                    End If
                End If
            End If

            If Check_Column(txtEMUDP1) And txtMUDP1name <> "" Then
                excelcellname = txtEMUDP1 & CurrentExcelRow
                If If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString) <> currentstruct.GetUdpProperty(txtMUDP1name) Then
                    currentstruct.SetUdpProperty(txtMUDP1name, If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString))
                End If
            End If

            If Check_Column(txtEMUDP2) And txtMUDP2name <> "" Then
                excelcellname = txtEMUDP2 & CurrentExcelRow
                If If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString) <> currentstruct.GetUdpProperty(txtMUDP2name) Then
                    currentstruct.SetUdpProperty(txtMUDP2name, If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString))
                End If
            End If

            If Check_Column(txtEMUDP3) And txtMUDP3name <> "" Then
                excelcellname = txtEMUDP3 & CurrentExcelRow
                If If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString) <> currentstruct.GetUdpProperty(txtMUDP3name) Then
                    currentstruct.SetUdpProperty(txtMUDP3name, If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString))
                End If
            End If

            If Check_Column(txtEMUDP4) And txtMUDP4name <> "" Then
                excelcellname = txtEMUDP4 & CurrentExcelRow
                If If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString) <> currentstruct.GetUdpProperty(txtMUDP4name) Then
                    currentstruct.SetUdpProperty(txtMUDP4name, If(ExcelWorkSheet.Range(excelcellname).Value Is Nothing, "", ExcelWorkSheet.Range(excelcellname).Value.ToString))
                End If
            End If

            currentstruct.Update()
            currentpipe.Update()
            common.DebugProc.ddebug(1, String.Format("EndStructure-2:name={0},rimelev={1}, sump={2}",
                                currentstruct.Name, currentstruct.RimElevation,
                             currentstruct.SumpDepth))
        End If

        ' When sump checking is on, every pipe in this pipe's group is checked, after both
        ' structures have been written.
        If IsCheckSumps Then
            For Each structureItem In currentpipe.ExportPipeGroup
                PipeFunctions.CheckSumps(structureItem.pipeAeccObj)
            Next
        End If
    End Sub
End Class
