' Applies one spreadsheet row to one pipe in the drawing and then to the structures at each end of
' that pipe. The row is Me.CurrentExcelRow of Me.ExcelWorkSheet, and each cell address is a column
' value joined to the row number (for example D and 7 give D7). The pipe's family and size are
' settled first, with a dialog for sizes that don't match. After that come the description, the
' inverts, the hydraulic and energy values, and the text fields. Inverts come after the resize
' because they depend on the final inner height. PipeSizeReplacements and PipeNtwrkPartValues live
' on the form and carry over between calls. Under Option Compare Text every string = and <> in
' this file ignores case, so a unit of "MM" matches "mm".
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caller must set CurrentExcelRow to the row for currentpipe before calling. Numeric
    ''' fields with an empty or non-numeric cell are left as they are. Bedding, flow rate and
    ''' structure user properties are written from any cell, and an empty cell becomes an empty
    ''' string.
    ''' </summary>
    Private Sub ImportASinglePipe_Step2(currentpipe As PipeImportExportItem)
        Dim structure1 As Autodesk.AECC.Interop.Pipe.AeccStructure
        Dim currentcell As String
        Dim partfamilyGuid As String

        Dim unitstring = ""
        Dim shapestring = "circular"

        Dim pwidth = 0.0
        Dim pheight = 0.0

        ' This is the width passed to the resize. It holds the sheet value when the size comes
        ' from the sheet, and the drawing's current inner width otherwise.
        Dim pdiawidth As Decimal

        ' Set to True by a family change or by a sheet size that differs from the drawing. Nothing
        ' is resized or swapped unless it is True.
        Dim updatepipe As Boolean

        Dim drawingwidth As Double
        Dim drawingheight = 0.0

        Dim pwidthFromDrawing = 0.0
        Dim pheightFromDrawing = 0.0

        ' This is 1000 for mm and 12 for inch. It stays 1 otherwise, and the resize receives it
        ' together with pdiawidth.
        Dim mmfactor As Integer

        ' Every pipe in the group is recorded in SelectedPipes, and the Contains check stops a
        ' pipe from being added twice across calls.
        For Each ppipe As PipeRunPipe In currentpipe.ExportPipeGroup
            If Not SelectedPipes.Contains(ppipe) Then
                SelectedPipes.Add(ppipe)
            End If
        Next

        Dim currentrow As Microsoft.Office.Interop.Excel.Range = CType(Me.ExcelWorkSheet.Rows(Me.CurrentExcelRow), Microsoft.Office.Interop.Excel.Range)

        ' Scans the part data fields to learn the pipe's shape and the units of its size. The last
        ' matching field wins. With no match the shape stays circular and unitstring stays empty.
        For ifields = 0 To currentpipe.PartDataRecord.Count - 1
            Dim pdfrec As Autodesk.AECC.Interop.Pipe.AeccPartDataField = currentpipe.PartDataRecord.Item(ifields)
            If pdfrec.Context = 208 Then
                Dim fieldname = pdfrec.Tag.ToString
            End If
            If pdfrec.Context = 401 Then 'this is the inner dia
                unitstring = pdfrec.Units
                shapestring = "circular"
            End If
            ' A width field or a height field alone is enough to mark the pipe rectangular.
            If pdfrec.Context = 402 Or pdfrec.Context = 403 Then 'this is the inner width or height
                unitstring = pdfrec.Units

                shapestring = "rectangular"
            End If
        Next

        updatepipe = False

        Dim pfam As String

        ' The family changes only when the cell names a different family and a pipe-domain family
        ' with that name exists in the reference part list. If several entries share the name, the
        ' last one wins.
        If Check_Column(Me.txtPartFamily) = True Then

            currentcell = Me.txtPartFamily & CStr(Me.CurrentExcelRow)
            pfam = CStr(Me.ExcelWorkSheet.Range(currentcell).Value)
            If String.IsNullOrEmpty(pfam) Then pfam = ""
            If currentpipe.PartFamily.Name <> pfam Then

                Dim families = PipeNetwork.ReferencePartList
                For jspec = 0 To families.Count - 1
                    Dim thefamily = families.Item(jspec)
                    If thefamily.Domain = Autodesk.AECC.Interop.Pipe.AeccPipeNetworkDomain.aeccDomPipe Then
                        If thefamily.Name = pfam Then
                            partfamilyGuid = thefamily.Guid
                            updatepipe = True
                        End If
                    End If
                Next

                ' partfamilyGuid is still Nothing when no family matched, and VB treats Nothing as
                ' equal to "" here. The pipe then keeps its own family Guid, and updatepipe is
                ' left as it was.
                If partfamilyGuid = "" Then
                    partfamilyGuid = currentpipe.PartFamily.Guid
                End If

            Else
                partfamilyGuid = currentpipe.PartFamily.Guid
            End If
        Else
            partfamilyGuid = currentpipe.PartFamily.Guid
        End If

        mmfactor = 1
        ' And binds tighter than Or in VB, so this reads as (diameter column and circular) or
        ' (width and height columns and rectangular). An empty or non-numeric size cell counts as
        ' no size column, so the pipe keeps its size.
        Dim sizeFromSheet As Boolean = Check_Column(Me.txtDiameter) = True And shapestring = "circular" AndAlso IsNumeric(Me.ExcelWorkSheet.Range(Me.txtDiameter & CStr(Me.CurrentExcelRow)).Value) _
                Or Check_Column(Me.txtWidth) = True And Check_Column(Me.txtHeight) = True And shapestring = "rectangular" AndAlso IsNumeric(Me.ExcelWorkSheet.Range(Me.txtWidth & CStr(Me.CurrentExcelRow)).Value) AndAlso IsNumeric(Me.ExcelWorkSheet.Range(Me.txtHeight & CStr(Me.CurrentExcelRow)).Value)
        ' Example: a circular pipe whose units are "mm" and whose diameter cell holds 450 reads
        ' pwidth = pheight = 450. The pipe is updated only if the drawing's inner diameter times
        ' 1000 isn't approximately 450.
        If sizeFromSheet Then
            If shapestring = "circular" Then

                currentcell = Me.txtDiameter & CStr(Me.CurrentExcelRow)
                pwidth = CDbl(Me.ExcelWorkSheet.Range(currentcell).Value)
                ' A circular pipe gets its height set to its diameter, so the height resize
                ' receives the same figure.
                pheight = pwidth

            ElseIf shapestring = "rectangular" Then

                currentcell = Me.txtWidth & CStr(Me.CurrentExcelRow)

                pwidth = CDbl(Me.ExcelWorkSheet.Range(currentcell).Value)

                currentcell = Me.txtHeight & CStr(Me.CurrentExcelRow)

                pheight = CDbl(Me.ExcelWorkSheet.Range(currentcell).Value)

            End If

            ' Drawing sizes are scaled into the sheet's units before comparing: times 1000 for mm
            ' and times 12 for inch. For example, an inner width of 0.45 with mm units gives 450.
            drawingwidth = currentpipe.InnerDiameterOrWidth
            drawingheight = currentpipe.InnerHeight

            If unitstring = "mm" Then
                mmfactor = 1000
                pwidthFromDrawing = drawingwidth * 1000
                pheightFromDrawing = drawingheight * 1000
            End If

            If unitstring = "inch" Then
                mmfactor = 12
                pwidthFromDrawing = drawingwidth * 12
                pheightFromDrawing = drawingheight * 12
            End If

            ' The resize receives the sheet value unscaled, and mmfactor tells it the scale.
            pdiawidth = CDec(pwidth)

            If pwidth.ApproximatelyEquals(pwidthFromDrawing) = False Then
                updatepipe = True
            End If


            ' Height differences count only for rectangular pipes, because a circular pipe's
            ' height already follows its diameter.
            If pheight.ApproximatelyEquals(pheightFromDrawing) = False And shapestring = "rectangular" Then
                updatepipe = True
            End If
        Else
            ' With no size from the sheet, the drawing width is kept, mmfactor stays 1 and pheight
            ' stays 0.0. A change of family alone therefore resizes to the current width.
            pdiawidth = CDec(currentpipe.InnerDiameterOrWidth)
        End If


        If updatepipe = True Then


            Try

                ' PipeNetworkPartValues is built at most once and kept on the form, so later rows
                ' and the structure resizes reuse it. DoEvents lets the status text repaint before
                ' construction starts.
                If Me.PipeNtwrkPartValues Is Nothing Then
                    Me.lblStatus.Text = "Please wait .... setting up..."
                    System.Windows.Forms.Application.DoEvents()
                    Me.PipeNtwrkPartValues = New PipeNetworkPartValues
                    Me.lblStatus.Text = ""
                End If

                ' The height is applied before the diameter or width. Both calls use the family
                ' Guid chosen above.
                currentpipe.ResizeByInnerHeight(partfamilyGuid, pheight, True)
                currentpipe.ResizeByInnerDiaOrWidth(partfamilyGuid, pdiawidth, True, Me.PipeNtwrkPartValues, mmfactor)

                ' The actual size is read back after the resize. A result that doesn't match the
                ' sheet triggers the replacement logic below.
                If sizeFromSheet Then

                    drawingwidth = currentpipe.InnerDiameterOrWidth
                    drawingheight = currentpipe.InnerHeight

                    If unitstring = "mm" Then
                        pwidthFromDrawing = drawingwidth * 1000
                        pheightFromDrawing = drawingheight * 1000
                    End If

                    If unitstring = "inch" Then
                        pwidthFromDrawing = drawingwidth * 12
                        pheightFromDrawing = drawingheight * 12
                    End If


                    ' A width mismatch looks for a replacement part. A height mismatch on its own
                    ' only shows a warning.
                    If pwidthFromDrawing.ApproximatelyEquals(pwidth) = False Then

                        Dim foundpfamsizereplacement As SavedPartSizeItem = Nothing

                        'see if the replacement has already been found. if so use that one.
                        For Each lookupitem As SavedPartSizeItem In PipeSizeReplacements
                            ' Saved replacements are keyed by the width requested in the sheet,
                            ' and the first one within tolerance wins. For example, once 375 has
                            ' been mapped with the reuse option, later rows asking for 375 swap to
                            ' that part without showing the dialog.
                            If pwidth.ApproximatelyEquals(lookupitem.SizeToUse) = True Then
                                foundpfamsizereplacement = lookupitem
                                Exit For
                            End If
                        Next

                        If foundpfamsizereplacement Is Nothing Then

                            Dim sMessage As String = "Pipe size not found: " & currentpipe.Name & Environment.NewLine _
                            & "Desired Pipe Size: " & pwidth

                            ' The dialog offers pipe sizes from PipeNtwrkPartValues.PartListItems.
                            ' AutoCAD's ShowModalDialog displays it modally over the AutoCAD
                            ' window.
                            Using aform As New frmPartSizes(sMessage, Me.PipeNtwrkPartValues.PartListItems, False, frmPartSizes.PartSizeRequired.PipeOnly,
                HelpTopic)

                            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(aform)

                            ' If the dialog isn't confirmed, the pipe stays at whatever size the
                            ' resize produced.
                            If aform.DialogResult = Windows.Forms.DialogResult.OK Then

                                Dim partreplacementInfo As New SavedPartSizeItem

                                partreplacementInfo.PartFamily = aform.PipeFamilyToUse
                                partreplacementInfo.PartList = aform.PartListNameToUse
                                partreplacementInfo.PartSize = aform.PipeSizeToUse
                                partreplacementInfo.SizeToUse = pwidth
                                ' The choice is remembered in PipeSizeReplacements only when the
                                ' user asks for it. That list outlives this call, so the choice
                                ' also applies to later rows.
                                If aform.UseForNextFoundSize = True Then
                                    PipeSizeReplacements.Add(partreplacementInfo)
                                End If

                                currentpipe.SwapPartFamilyAndSize(partreplacementInfo.PartFamily.ObjId, partreplacementInfo.PartSize.ObjId)

                            End If
                            End Using

                        Else
                            currentpipe.SwapPartFamilyAndSize(foundpfamsizereplacement.PartFamily.ObjId, foundpfamsizereplacement.PartSize.ObjId)
                        End If



                    ElseIf pheightFromDrawing.ApproximatelyEquals(pheight) = False Then

                        ' This is reached only when the width already matches the sheet but the
                        ' height does not.
                        MsgBox("Pipe " & currentpipe.Name & " had problems. The height is less than what is in the excel file. You may have to adjust this manually.")

                    End If
                End If

            Catch ex As Exception

                ' Any exception in the resize path lands here, including one from the dialog or
                ' the swap. The message is shown and the rest of the row is still applied.
                MsgBox("Could not resize Pipe: " & currentpipe.Name & ". The Excel Worksheet probably contains a pipe size that is too large.")

            End Try

        End If

        'set description
        If Me.chkUpdateDescription.Checked = False Then
            ' With the update box unchecked, the description comes from the sheet column. With it
            ' checked, the description becomes the part size name, but only when the pipe was
            ' marked for update. Otherwise the description is left unchanged.
            If Check_Column(Me.txtDescription) = True Then

                currentcell = Me.txtDescription & CStr(Me.CurrentExcelRow)
                currentpipe.Description = CStr(Me.ExcelWorkSheet.Range(currentcell).Value)

            End If
        ElseIf updatepipe = True Then
            If Not currentpipe.PartFamily Is Nothing Then
                currentpipe.Description = currentpipe.PartSizeName
            End If

        End If
        'set start invert

        drawingheight = currentpipe.InnerHeight
        ' The invert is compared exactly, so any tiny numeric difference rewrites the Z value.
        If Check_Column(Me.txtStartInvert) = True Then

            currentcell = Me.txtStartInvert & CStr(Me.CurrentExcelRow)

            If IsNumeric(Me.ExcelWorkSheet.Range(currentcell).Value) = True Then

                ' The sheet holds the invert but the pipe point is set at invert plus half the
                ' inner height. For example, invert 100.00 and inner height 1.5 give Z 100.75.
                ' drawingheight is the pipe's inner height, read after any resize or size swap.
                If currentpipe.StartPoint.Z <> CDbl(Me.ExcelWorkSheet.Range(currentcell).Value) + drawingheight / 2 Then
                    currentpipe.SetStartPointZ(CDbl(Me.ExcelWorkSheet.Range(currentcell).Value) + drawingheight / 2)
                End If

            End If
        End If

        'set end invert
        If Check_Column(Me.txtEndInvert) = True Then

            currentcell = Me.txtEndInvert & CStr(Me.CurrentExcelRow)
            If IsNumeric(Me.ExcelWorkSheet.Range(currentcell).Value) = True Then

                ' The end invert uses the same half-height offset. For example, invert 98.20 with
                ' inner height 0.6 gives Z 98.50.
                If currentpipe.EndPoint.Z <> CDbl(Me.ExcelWorkSheet.Range(currentcell).Value) + drawingheight / 2 Then
                    currentpipe.SetEndPointZ(CDbl(Me.ExcelWorkSheet.Range(currentcell).Value) + drawingheight / 2)
                End If

            End If
        End If

        'set hgls
        If Check_Column(Me.txtHGLUp) = True Then

            currentcell = Me.txtHGLUp & CStr(Me.CurrentExcelRow)
            If IsNumeric(Me.ExcelWorkSheet.Range(currentcell).Value) = True Then

                ' HGL values are taken as they are, with no offset, and written only when they
                ' differ from the pipe's current value.
                If currentpipe.HGLUp <> CDbl(Me.ExcelWorkSheet.Range(currentcell).Value) Then
                    currentpipe.HGLUp = CDbl(Me.ExcelWorkSheet.Range(currentcell).Value)
                End If
            End If
        End If

        If Check_Column(Me.txtHGLDown) = True Then

            currentcell = Me.txtHGLDown & CStr(Me.CurrentExcelRow)
            If IsNumeric(Me.ExcelWorkSheet.Range(currentcell).Value) = True Then

                If currentpipe.HGLDown <> CDbl(Me.ExcelWorkSheet.Range(currentcell).Value) Then
                    currentpipe.HGLDown = CDbl(Me.ExcelWorkSheet.Range(currentcell).Value)
                End If
            End If
        End If

        'set pipe EGl's
        If Check_Column(Me.txtPipeEGLUp) = True Then

            currentcell = Me.txtPipeEGLUp & CStr(Me.CurrentExcelRow)
            If IsNumeric(Me.ExcelWorkSheet.Range(currentcell).Value) = True Then

                ' EGL values follow the same rules: only numeric cells are used, and a value is
                ' written only when it differs.
                If currentpipe.EGLUp <> CDbl(Me.ExcelWorkSheet.Range(currentcell).Value) Then
                    currentpipe.EGLUp = CDbl(Me.ExcelWorkSheet.Range(currentcell).Value)
                End If
            End If
        End If

        If Check_Column(Me.txtPipeEGLDown) = True Then

            currentcell = Me.txtPipeEGLDown & CStr(Me.CurrentExcelRow)
            If IsNumeric(Me.ExcelWorkSheet.Range(currentcell).Value) = True Then

                If currentpipe.EGLDown <> CDbl(Me.ExcelWorkSheet.Range(currentcell).Value) Then
                    currentpipe.EGLDown = CDbl(Me.ExcelWorkSheet.Range(currentcell).Value)
                End If
            End If

        End If

        If Check_Column(Me.txtBedding) = True Then

            currentcell = Me.txtBedding & CStr(Me.CurrentExcelRow)

            ' An empty bedding cell sets an empty string and clears any existing value. Any other
            ' value is stored as text.
            currentpipe.Bedding = If(Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing, "", Me.ExcelWorkSheet.Range(currentcell).Value.ToString())

        End If

        If Check_Column(Me.txtFlowRate) = True Then

            currentcell = Me.txtFlowRate & CStr(Me.CurrentExcelRow)

            ' The flow rate is stored as text, and an empty cell clears it in the same way as
            ' bedding.
            currentpipe.FlowRate = If(Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing, "", Me.ExcelWorkSheet.Range(currentcell).Value.ToString())

        End If

        Dim newValue As String
        ' A pipe user property needs both a column and a property name. An empty cell leaves the
        ' property untouched, unlike the structure properties further down.
        If Check_Column(Me.txtPipeUDP1) = True And Me.txtPipeUDP1Name <> "" Then

            currentcell = Me.txtPipeUDP1 & CStr(Me.CurrentExcelRow)

            If Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing = False Then

                newValue = If(Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing, "", Me.ExcelWorkSheet.Range(currentcell).Value.ToString())

                currentpipe.SetUDP(Me.txtPipeUDP1Name, newValue)

            End If
        End If

        If Check_Column(Me.txtPipeUDP2) = True And Me.txtPipeUDP2Name <> "" Then

            currentcell = Me.txtPipeUDP2 & CStr(Me.CurrentExcelRow)

            If Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing = False Then

                newValue = If(Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing, "", Me.ExcelWorkSheet.Range(currentcell).Value.ToString())

                currentpipe.SetUDP(Me.txtPipeUDP2Name, newValue)

            End If
        End If

        If Check_Column(Me.txtPipeUDP3) = True And Me.txtPipeUDP3Name <> "" Then

            currentcell = Me.txtPipeUDP3 & CStr(Me.CurrentExcelRow)

            If Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing = False Then

                newValue = If(Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing, "", Me.ExcelWorkSheet.Range(currentcell).Value.ToString())

                currentpipe.SetUDP(Me.txtPipeUDP3Name, newValue)

            End If
        End If

        If Check_Column(Me.txtPipeUDP4) = True And Me.txtPipeUDP4Name <> "" Then

            currentcell = Me.txtPipeUDP4 & CStr(Me.CurrentExcelRow)

            If Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing = False Then

                newValue = If(Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing, "", Me.ExcelWorkSheet.Range(currentcell).Value.ToString())

                currentpipe.SetUDP(Me.txtPipeUDP4Name, newValue)

            End If

        End If

        'structure 1 resize
        structure1 = currentpipe.StartStructure
        ' The start structure is edited through its COM object. Update is then called on the
        ' structure and then on the pipe, after all fields have been written.
        If Not structure1 Is Nothing Then
            DebugProc.ddebug(1, $"StartStructure:name={structure1.Name},rimelev={structure1.RimElevation}, sump={structure1.SumpDepth}")
            ' AndAlso skips the cell read entirely when the column check fails.
            If Check_Column(Me.txtSMDiameter) = True AndAlso IsNumeric(Me.ExcelWorkSheet.Range(Me.txtSMDiameter & CStr(Me.CurrentExcelRow)).Value) Then

                currentcell = Me.txtSMDiameter & CStr(Me.CurrentExcelRow)
                ' An empty or non-numeric cell is skipped and leaves the structure as it is.
                Dim structwidth = CDbl(Me.ExcelWorkSheet.Range(currentcell).Value)

                ' The widths are compared approximately, so a tiny floating-point difference
                ' doesn't trigger a resize.
                If structwidth.ApproximatelyEquals(structure1.StructureInnerDiameterOrWidth) = False Then

                    ' FromAcadObject turns the COM structure into an ObjectId, and GetObject opens
                    ' it for write through the top transaction. That transaction must be active.
                    CType(DBObject.FromAcadObject(structure1).GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Structure).ResizeStructure(PipeNtwrkPartValues, structwidth)

                End If
            End If

            If Check_Column(Me.txtSMRim) = True Then 'set start structure Rim elevation to excel file value if different

                currentcell = Me.txtSMRim & CStr(Me.CurrentExcelRow)
                If IsNumeric(Me.ExcelWorkSheet.Range(currentcell).Value) = True Then
                    ' Rim elevation and sump depth are compared exactly and written only when they
                    ' differ.
                    If CDbl(Me.ExcelWorkSheet.Range(currentcell).Value) <> structure1.RimElevation Then
                        DebugProc.ddebug(1, $"RimElevation:name={structure1.Name},rimelev={structure1.RimElevation}, fromExcel={Me.ExcelWorkSheet.Range(currentcell).Value}, cellName={currentcell}")
                        structure1.RimElevation = CDbl(Me.ExcelWorkSheet.Range(currentcell).Value)
                        DebugProc.ddebug(1, $"RimElevation-2:rimelev={structure1.RimElevation}")
                    End If

                End If

            End If

            If Check_Column(Me.txtSMSump) = True Then 'set start structure sump depth to excel file value if different
                currentcell = Me.txtSMSump & CStr(Me.CurrentExcelRow)
                If IsNumeric(Me.ExcelWorkSheet.Range(currentcell).Value) = True Then
                    If CDbl(Me.ExcelWorkSheet.Range(currentcell).Value) <> structure1.SumpDepth Then
                        DebugProc.ddebug(1, $"SumpDepth:name={structure1.Name},sumpDepth={structure1.SumpDepth}, fromExcel={Me.ExcelWorkSheet.Range(currentcell).Value}, cellName={currentcell}")
                        structure1.SumpDepth = CDbl(Me.ExcelWorkSheet.Range(currentcell).Value)
                        DebugProc.ddebug(1, $"SumpDepth-2:sumpDepth={structure1.SumpDepth}")

                    End If

                End If

            End If

            'App 1 UDP
            If Check_Column(Me.txtSMUDP1) = True And Me.txtMUDP1name <> "" Then

                ' For a structure property, an empty cell becomes "" and is written whenever it
                ' differs from the current value, so a blank cell clears the property. The start
                ' and end structures share the same four property names.
                currentcell = Me.txtSMUDP1 & CStr(Me.CurrentExcelRow)
                newValue = If(Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing, "", Me.ExcelWorkSheet.Range(currentcell).Value.ToString())

                If newValue <> structure1.GetUdpProperty(Me.txtMUDP1name) Then
                    structure1.SetUdpProperty(Me.txtMUDP1name, newValue)
                End If
            End If

            'App 2 UDP
            If Check_Column(Me.txtSMUDP2) = True And Me.txtMUDP2name <> "" Then

                currentcell = Me.txtSMUDP2 & CStr(Me.CurrentExcelRow)
                newValue = If(Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing, "", Me.ExcelWorkSheet.Range(currentcell).Value.ToString())

                If newValue <> structure1.GetUdpProperty(Me.txtMUDP2name) Then
                    structure1.SetUdpProperty(Me.txtMUDP2name, newValue)
                End If
            End If

            'App 3 UDP
            If Check_Column(Me.txtSMUDP3) = True And Me.txtMUDP3name <> "" Then

                currentcell = Me.txtSMUDP3 & CStr(Me.CurrentExcelRow)
                newValue = If(Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing, "", Me.ExcelWorkSheet.Range(currentcell).Value.ToString())

                If newValue <> structure1.GetUdpProperty(Me.txtMUDP3name) Then
                    structure1.SetUdpProperty(Me.txtMUDP3name, newValue)
                End If
            End If

            'App 4 UDP
            If Check_Column(Me.txtSMUDP4) = True And Me.txtMUDP4name <> "" Then

                currentcell = Me.txtSMUDP4 & CStr(Me.CurrentExcelRow)
                newValue = If(Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing, "", Me.ExcelWorkSheet.Range(currentcell).Value.ToString())

                If newValue <> structure1.GetUdpProperty(Me.txtMUDP4name) Then
                    structure1.SetUdpProperty(Me.txtMUDP4name, newValue)
                End If
            End If
            DebugProc.ddebug(1, $"name={structure1.Name},rimelev={structure1.RimElevation}, sump={structure1.SumpDepth}")
            ' The structure's Update runs before the pipe's, after all changes to the start
            ' structure.
            structure1.Update()
            currentpipe.Update()

        End If

        structure1 = currentpipe.EndStructure
        ' The end structure goes through the same steps, reading its own txtEM columns.
        If Not structure1 Is Nothing Then
            DebugProc.ddebug(1, $"EndStructure:name={structure1.Name},rimelev={structure1.RimElevation}, sump={structure1.SumpDepth}")
            If Check_Column(Me.txtEMDiameter) = True AndAlso IsNumeric(Me.ExcelWorkSheet.Range(Me.txtEMDiameter & CStr(Me.CurrentExcelRow)).Value) Then

                currentcell = Me.txtEMDiameter & CStr(Me.CurrentExcelRow)
                Dim structwidth = CDbl(Me.ExcelWorkSheet.Range(currentcell).Value)

                If structwidth.ApproximatelyEquals(structure1.StructureInnerDiameterOrWidth) = False Then

                    CType(DBObject.FromAcadObject(structure1).GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Structure).ResizeStructure(PipeNtwrkPartValues, structwidth)

                End If
            End If

            If Check_Column(Me.txtEMRim) = True Then 'set end structure Rim elevation to excel file value if different

                currentcell = Me.txtEMRim & CStr(Me.CurrentExcelRow)
                If IsNumeric(Me.ExcelWorkSheet.Range(currentcell).Value) = True Then
                    If CDbl(Me.ExcelWorkSheet.Range(currentcell).Value) <> structure1.RimElevation Then

                        structure1.RimElevation = CDbl(Me.ExcelWorkSheet.Range(currentcell).Value)

                    End If
                End If
            End If

            If Check_Column(Me.txtEMSump) = True Then 'set end structure sump depth to excel file value if different

                currentcell = Me.txtEMSump & CStr(Me.CurrentExcelRow)
                If IsNumeric(Me.ExcelWorkSheet.Range(currentcell).Value) = True Then
                    If CDbl(Me.ExcelWorkSheet.Range(currentcell).Value) <> structure1.SumpDepth Then

                        structure1.SumpDepth = CDbl(Me.ExcelWorkSheet.Range(currentcell).Value)

                    End If
                End If

            End If

            'app 1 UDP
            If Check_Column(Me.txtEMUDP1) = True And Me.txtMUDP1name <> "" Then

                ' The end structure reuses the start structure's property names, so both ends fill
                ' the same four properties from different columns.
                currentcell = Me.txtEMUDP1 & CStr(Me.CurrentExcelRow)
                newValue = If(Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing, "", Me.ExcelWorkSheet.Range(currentcell).Value.ToString())

                If newValue <> structure1.GetUdpProperty(Me.txtMUDP1name) Then
                    structure1.SetUdpProperty(Me.txtMUDP1name, newValue)
                End If
            End If

            'App 2 UDP
            If Check_Column(Me.txtEMUDP2) = True And Me.txtMUDP2name <> "" Then

                currentcell = Me.txtEMUDP2 & CStr(Me.CurrentExcelRow)
                newValue = If(Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing, "", Me.ExcelWorkSheet.Range(currentcell).Value.ToString())

                If newValue <> structure1.GetUdpProperty(Me.txtMUDP2name) Then
                    structure1.SetUdpProperty(Me.txtMUDP2name, newValue)
                End If
            End If

            'App 3 UDP
            If Check_Column(Me.txtEMUDP3) = True And Me.txtMUDP3name <> "" Then

                currentcell = Me.txtEMUDP3 & CStr(Me.CurrentExcelRow)
                newValue = If(Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing, "", Me.ExcelWorkSheet.Range(currentcell).Value.ToString())

                If newValue <> structure1.GetUdpProperty(Me.txtMUDP3name) Then
                    structure1.SetUdpProperty(Me.txtMUDP3name, newValue)
                End If
            End If

            'App 4 UDP
            If Check_Column(Me.txtEMUDP4) = True And Me.txtMUDP4name <> "" Then

                currentcell = Me.txtEMUDP4 & CStr(Me.CurrentExcelRow)
                newValue = If(Me.ExcelWorkSheet.Range(currentcell).Value Is Nothing, "", Me.ExcelWorkSheet.Range(currentcell).Value.ToString())

                If newValue <> structure1.GetUdpProperty(Me.txtMUDP4name) Then
                    structure1.SetUdpProperty(Me.txtMUDP4name, newValue)
                End If
            End If

            ' The end structure is updated before the pipe, the same way as the start structure.
            structure1.Update()
            currentpipe.Update()
            DebugProc.ddebug(1, $"EndStructure-2:name={structure1.Name},rimelev={structure1.RimElevation}, sump={structure1.SumpDepth}")
        End If

        ' Sump checks run last, after both structures have been updated. They run for the start
        ' and the end of every pipe in the group, so a structure shared by two pipes is checked
        ' more than once.
        If Me.IsCheckSumps = True Then
            For Each ppipe As PipeRunPipe In currentpipe.ExportPipeGroup
                PipeFunctions.CheckStartSump(ppipe.pipeAeccObj)
                PipeFunctions.CheckEndSump(ppipe.pipeAeccObj)
            Next
        End If

    End Sub

End Class
