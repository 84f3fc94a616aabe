Imports System.Runtime.InteropServices
Imports Autodesk
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Internal

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies row CurrentExcelRow of the sheet to one pipe and to its start and end
    ''' structures. Each value is written only when Check_Column passes for its column, so other
    ''' properties are left as they are.
    ''' </summary>
    Private Sub ImportASinglePipe_Step2(ByVal currentpipe As PipeImportExportItem)


        Dim pipeAeccObj As AECC.Interop.Pipe.AeccPipe

        Dim cellname As String
        Dim FromExcel As String
        Dim CurrentPipeFamily As String
        Dim UnitsToUse As String
        UnitsToUse = ""
        Dim ShapeToUse As String
        ShapeToUse = "circular"
        Dim DiameterOrWidthFromExcel As Double
        Dim HeightFromExcel As Double

        ' Every pipe in the group is recorded in SelectedPipes once, and pipes already listed
        ' are skipped.
        For Each aPipe As PipeRunPipe In currentpipe.ExportPipeGroup
            If SelectedPipes.Contains(aPipe) = False Then
                SelectedPipes.Add(aPipe)
            End If
        Next

        Dim wsheet As Excel.Range = ExcelWorkSheet.Rows(CurrentExcelRow)

        'Get the Units and Shape of the Pipe
        For y As Integer = 0 To currentpipe.PartDataRecord.Count - 1
            Dim aFld As AECC.Interop.Pipe.AeccPartDataField = currentpipe.PartDataRecord.Item(y)

            If aFld.Context = AECC.Interop.Pipe.AeccPartDataContext.aeccContextSize Then
                Dim fldString As String = aFld.Tag.ToString
            End If

            If aFld.Context = AECC.Interop.Pipe.AeccPartDataContext.aeccContextSizePrimaryCircular Then
                UnitsToUse = aFld.Units
                ShapeToUse = "circular"
            End If

            If aFld.Context = AECC.Interop.Pipe.AeccPartDataContext.aeccContextSizePrimaryHeight Or aFld.Context = AECC.Interop.Pipe.AeccPartDataContext.aeccContextSizePrimaryWidth Then
                UnitsToUse = aFld.Units
                ShapeToUse = "rectangular"
            End If
        Next
        Dim NeedToResize As Boolean
        NeedToResize = False


        'Check to see if we need to replace the part family
        '
        Dim newPipePartFamily As String
        If Check_Column(txtPartFamily) Then
            cellname = txtPartFamily & CurrentExcelRow
            CurrentPipeFamily = ExcelWorkSheet.Range(cellname).Value
            ' A blank cell becomes "", which matches no pipe family, so the pipe keeps its
            ' current family.
            If String.IsNullOrEmpty(CurrentPipeFamily) Then CurrentPipeFamily = ""
            If currentpipe.PartFamily.Name <> CurrentPipeFamily Then
                Dim pNet As AECC.Interop.Pipe.AeccPipeNetwork = PipeNetwork

                'Go through the parts and see if the partfamily ever existed

                Dim partlist As AECC.Interop.Pipe.AeccPartList = pNet.ReferencePartList
                For i As Integer = 0 To partlist.Count - 1
                    Dim partfamily As AECC.Interop.Pipe.AeccPartFamily = partlist.Item(i)


                    If partfamily.Domain = AECC.Interop.Pipe.AeccPipeNetworkDomain.aeccPartDomainPipe Then



                        ' With several pipe families of the same name, the last one in the
                        ' list wins. Only a match sets NeedToResize for a family change.
                        If partfamily.Name = CurrentPipeFamily Then
                            newPipePartFamily = partfamily.Guid
                            NeedToResize = True
                        End If
                    End If
                Next

                ' This branch is also reached when the sheet names no pipe family in the
                ' reference part list, so the pipe keeps its family.
                If newPipePartFamily = "" Then
                    newPipePartFamily = currentpipe.PartFamily.Guid
                End If
            Else
                newPipePartFamily = currentpipe.PartFamily.Guid
            End If

        Else
            newPipePartFamily = currentpipe.PartFamily.Guid
        End If
        '

        'Check to see if we need to resize the pipe
        '
        Dim NewUnitsMultiplier As Integer
        ' The multiplier turns drawing units into the sheet's units. "mm" uses 1000, so a
        ' drawing value of 0.375 becomes 375, and "inch" uses 12, so 1.5 becomes 18. Any other
        ' units leave the multiplier at 1 and the converted sizes at 0.
        NewUnitsMultiplier = 1

        Dim currentPipeWidthOrDia As Double
        Dim currentPipeHeight As Double
        Dim currentPipeWidthOrDiaNew As Double
        Dim currentPipeHeightNew As Double
        Dim newPipeDia As Decimal

        'Get the Pipe Diameter/Width/Height from Excel
        ' An empty or non-numeric size cell counts as no size column, so the pipe keeps its size.
        Dim sizeFromSheet As Boolean = (Check_Column(txtDiameter) And ShapeToUse = "circular" AndAlso IsNumeric(ExcelWorkSheet.Range(txtDiameter & CurrentExcelRow).Value)) Or (Check_Column(txtWidth) And Check_Column(txtHeight) And ShapeToUse = "rectangular" AndAlso IsNumeric(ExcelWorkSheet.Range(txtWidth & CurrentExcelRow).Value) AndAlso IsNumeric(ExcelWorkSheet.Range(txtHeight & CurrentExcelRow).Value))
        If sizeFromSheet Then


            If ShapeToUse = "circular" Then
                'Get the pipe diameter from excel file
                cellname = txtDiameter & CurrentExcelRow
                DiameterOrWidthFromExcel = ExcelWorkSheet.Range(cellname).Value
                ' A circular pipe uses its diameter as its height, so the height passed to the
                ' resize equals the diameter.
                HeightFromExcel = DiameterOrWidthFromExcel
            ElseIf ShapeToUse = "rectangular" Then
                'Get the pipe width from excel file
                cellname = txtWidth & CurrentExcelRow
                DiameterOrWidthFromExcel = ExcelWorkSheet.Range(cellname).Value

                'Get the pipe height from excel file
                cellname = txtHeight & CurrentExcelRow
                HeightFromExcel = ExcelWorkSheet.Range(cellname).Value
            End If

            'Get the diameter/width of the pipe from current drawing
            currentPipeWidthOrDia = currentpipe.InnerDiameterOrWidth

            currentPipeHeight = currentpipe.InnerHeight

            If UnitsToUse = "mm" Then
                NewUnitsMultiplier = 1000
                currentPipeWidthOrDiaNew = currentPipeWidthOrDia * 1000  'convert to mm
                currentPipeHeightNew = currentPipeHeight * 1000
            End If

            If UnitsToUse = "inch" Then
                NewUnitsMultiplier = 12
                currentPipeWidthOrDiaNew = currentPipeWidthOrDia * 12 'convert to inches
                currentPipeHeightNew = currentPipeHeight * 12
            End If

            newPipeDia = DiameterOrWidthFromExcel

            'compare the two, but need to improve rounding errors
            If Not DiameterOrWidthFromExcel.ApproximatelyEquals(currentPipeWidthOrDiaNew) Then
                NeedToResize = True
            End If

            ' Height is compared only for rectangular pipes.
            If Not HeightFromExcel.ApproximatelyEquals(currentPipeHeightNew) And ShapeToUse = "rectangular" Then
                NeedToResize = True
            End If

        Else
            ' Without size columns for this shape, the current inner size is kept in drawing
            ' units, with the multiplier left at 1.
            newPipeDia = currentpipe.InnerDiameterOrWidth
        End If


        'Resize the pipe network part if necessary
        If NeedToResize = True Then
            Try
                ' The part values are built once and kept across rows. DoEvents lets the
                ' status label paint before the constructor holds the UI thread.
                If PipeNtwrkPartValues Is Nothing Then

                    lblStatus.Text = "Please wait .... setting up..."
                    System.Windows.Forms.Application.DoEvents()

                    PipeNtwrkPartValues = New PipeNetworkPartValues()

                    lblStatus.Text = ""
                End If

                ' Both resizes use the family resolved above, so a family change and a size
                ' change are applied together.
                currentpipe.ResizeByInnerHeight(newPipePartFamily, HeightFromExcel, True)
                currentpipe.ResizeByInnerDiaOrWidth(newPipePartFamily, newPipeDia, True, PipeNtwrkPartValues, NewUnitsMultiplier)

                'If the Size is not correct - the program may have grabbed the wrong part size (for something with nearly the same name)
                'or the part Size is just too large and not in the catalog
                '
                If sizeFromSheet Then
                    ' Sizes are read back after the resize to see whether the catalog really
                    ' gave the requested size.
                    currentPipeWidthOrDia = currentpipe.InnerDiameterOrWidth
                    currentPipeHeight = currentpipe.InnerHeight

                    If UnitsToUse = "mm" Then
                        currentPipeWidthOrDiaNew = currentPipeWidthOrDia * 1000  'convert to mm
                        currentPipeHeightNew = currentPipeHeight * 1000
                    End If

                    If UnitsToUse = "inch" Then
                        currentPipeWidthOrDiaNew = currentPipeWidthOrDia * 12 'convert to inches
                        currentPipeHeightNew = currentPipeHeight * 12
                    End If


                    ' Only the width or diameter decides whether the user is asked for a
                    ' replacement. A height mismatch alone only gets a message below.
                    If Not currentPipeWidthOrDiaNew.ApproximatelyEquals(DiameterOrWidthFromExcel) Then

                        'OK - Need to Resize

                        'We know we need to resize the structure
                        ' but first check whether the Pipe Network contains the replacement size if it does use that
                        ' but if it contains the original size - we want to try the new size
                        ' but if it doesn't contain the new size - ugh - give a chance to use another size

                        'First - Check to see if we have already chosen a replacement given the old (original) size
                        '
                        Dim existingPipeSizeToUse As SavedPartSizeItem = Nothing

                        ' A saved replacement is keyed by the requested sheet size, not by
                        ' family, so one choice covers every later pipe asking for that size.
                        ' The first match wins.
                        For Each pipeSize As SavedPartSizeItem In PipeSizeReplacements
                            If DiameterOrWidthFromExcel.ApproximatelyEquals(pipeSize.SizeToUse) Then
                                existingPipeSizeToUse = pipeSize
                                Exit For
                            End If
                        Next

                        If existingPipeSizeToUse IsNot Nothing Then 'already replaced
                            currentpipe.SwapPartFamilyAndSize(existingPipeSizeToUse.PartFamily.ObjId, existingPipeSizeToUse.PartSize.ObjId)
                        Else

                            'Second - Have user choose replacement part family and sizes

                            'Show the form to change the part Sizes
                            Using frm As New frmPartSizes("Pipe size not found: " & currentpipe.Name & Environment.NewLine & "Desired Pipe Size: " & DiameterOrWidthFromExcel, PipeNtwrkPartValues.PartListItems, False, frmPartSizes.PartSizeRequired.PipeOnly, HelpTopic)
                            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)

                            ' On cancel, the pipe keeps whatever size the two resize calls
                            ' produced.
                            If frm.DialogResult = DialogResult.OK Then
                                Dim savedPipeSizeToUse As New SavedPartSizeItem
                                savedPipeSizeToUse.PartFamily = frm.PipeFamilyToUse
                                savedPipeSizeToUse.PartList = frm.PartListNameToUse
                                savedPipeSizeToUse.PartSize = frm.PipeSizeToUse
                                savedPipeSizeToUse.SizeToUse = DiameterOrWidthFromExcel

                                ' Unless the box is ticked, the choice applies to this pipe
                                ' only, and the next pipe wanting the same size prompts again.
                                If frm.UseForNextFoundSize = True Then
                                    PipeSizeReplacements.Add(savedPipeSizeToUse)
                                End If


                                'Swap part size

                                currentpipe.SwapPartFamilyAndSize(savedPipeSizeToUse.PartFamily.ObjId, savedPipeSizeToUse.PartSize.ObjId)


                            End If
                            End Using
                        End If
                    Else
                        ' The width matched, so nothing is changed here. The user is only told
                        ' that the height differs.
                        If Not currentPipeHeightNew.ApproximatelyEquals(HeightFromExcel) Then
                            MsgBox("Pipe " & currentpipe.Name & " had problems. The height is less than what is in the excel file. You may have to adjust this manually.")
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Any failure in the resize, the dialog or the swap lands here. The row's
                ' remaining columns are still applied.
                MsgBox("Could not resize Pipe: " & currentpipe.Name & ". The Excel Worksheet probably contains a pipe size that is too large.")
            End Try
        End If


        'Check to see if we need to update the pipe description (name) in the drawing
        If chkUpdateDescription.Checked = False Then
            If Check_Column(txtDescription) Then
                cellname = txtDescription & CurrentExcelRow
                currentpipe.Description = ExcelWorkSheet.Range(cellname).Value
            End If
        Else

            If NeedToResize Then
                If currentpipe.PartFamily IsNot Nothing Then
                    Dim pipeSize As String
                    pipeSize = currentpipe.PartSizeName
                    currentpipe.Description = pipeSize
                End If
            End If

        End If


        'Check to see if we need to update the pipe invert in the drawing
        '
        currentPipeHeight = currentpipe.InnerHeight
        If Check_Column(txtStartInvert) Then
            cellname = txtStartInvert & CurrentExcelRow
            'always read from excel on import
            If IsNumeric(ExcelWorkSheet.Range(cellname).Value) Then
                ' The sheet holds the invert, but the pipe's Z is set half the inner height
                ' above it. For example, an invert of 100.00 with an inner height of 0.60
                ' gives Z 100.30. currentPipeHeight is in drawing units, read after any resize
                ' or size swap, so the new height is used.
                If currentpipe.StartPoint.Z <> CDbl(ExcelWorkSheet.Range(cellname).Value) + currentPipeHeight / 2 Then
                    currentpipe.SetStartPointZ(CDbl(ExcelWorkSheet.Range(cellname).Value) + currentPipeHeight / 2)
                End If
            End If


        End If
        '


        If Check_Column(txtEndInvert) Then
            cellname = txtEndInvert & CurrentExcelRow
            'always read from excel on import
            If IsNumeric(ExcelWorkSheet.Range(cellname).Value) Then
                ' The end point follows the same invert-plus-half-height rule. The exact <>
                ' compare means any difference at all rewrites Z.
                If currentpipe.EndPoint.Z <> CDbl(ExcelWorkSheet.Range(cellname).Value) + currentPipeHeight / 2 Then
                    currentpipe.SetEndPointZ(CDbl(ExcelWorkSheet.Range(cellname).Value) + currentPipeHeight / 2)
                End If
            End If

        End If
        '

        'Check to see if we need to update the pipe's HGL upstream in the drawing
        '
        If Check_Column(txtHGLUp) Then
            cellname = txtHGLUp & CurrentExcelRow
            'always read from excel on import
            If IsNumeric(ExcelWorkSheet.Range(cellname).Value) Then
                ' HGL and EGL values skip non-numeric cells and are written only on an exact
                ' difference.
                If currentpipe.HGLUp <> CDbl(ExcelWorkSheet.Range(cellname).Value) Then
                    currentpipe.HGLUp = ExcelWorkSheet.Range(cellname).Value
                End If
            End If

        End If
        '


        'Check to see if we need to update the pipe's HGL dnstream in the drawing
        '
        If Check_Column(txtHGLDown) Then
            cellname = txtHGLDown & CurrentExcelRow
            'always read from excel on import
            If IsNumeric(ExcelWorkSheet.Range(cellname).Value) Then
                If currentpipe.HGLDown <> CDbl(ExcelWorkSheet.Range(cellname).Value) Then
                    currentpipe.HGLDown = ExcelWorkSheet.Range(cellname).Value
                End If
            End If

        End If
        '



        'Check to see if we need to update the pipe's EGL up in the drawing
        '
        If Check_Column(txtPipeEGLUp) Then
            cellname = txtPipeEGLUp & CurrentExcelRow
            'always read from excel on import
            If IsNumeric(ExcelWorkSheet.Range(cellname).Value) Then
                If currentpipe.EGLUp <> CDbl(ExcelWorkSheet.Range(cellname).Value) Then
                    currentpipe.EGLUp = ExcelWorkSheet.Range(cellname).Value
                End If
            End If

        End If
        '


        'Check to see if we need to update the pipe in the drawing
        '
        If Check_Column(txtPipeEGLDown) Then
            cellname = txtPipeEGLDown & CurrentExcelRow
            'always read from excel on import
            If IsNumeric(ExcelWorkSheet.Range(cellname).Value) Then
                If currentpipe.EGLDown <> CDbl(ExcelWorkSheet.Range(cellname).Value) Then
                    currentpipe.EGLDown = ExcelWorkSheet.Range(cellname).Value
                End If
            End If

        End If
        '

        'Check to see if we need to update the pipe in the drawing
        '
        If Check_Column(txtBedding) Then
            cellname = txtBedding & CurrentExcelRow
            'always read from excel on import

            currentpipe.Bedding = If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString)
        End If
        '

        'Check to see if we need to update the pipe in the drawing
        '
        If Check_Column(txtFlowRate) Then
            cellname = txtFlowRate & CurrentExcelRow
            'always read from excel on import
            currentpipe.FlowRate = If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString)
        End If
        '

        ''Check to see if we need to update the pipe in the drawing
        ''
        If Check_Column(txtPipeUDP1) And txtPipeUDP1Name <> "" Then
            cellname = txtPipeUDP1 & CurrentExcelRow
            'always read from excel on import
            If ExcelWorkSheet.Range(cellname).Value IsNot Nothing Then
                currentpipe.SetUDP(txtPipeUDP1Name, If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString))
            End If
        End If


        'Check to see if we need to update the pipe in the drawing
        '
        If Check_Column(txtPipeUDP2) And txtPipeUDP2Name <> "" Then
            cellname = txtPipeUDP2 & CurrentExcelRow
            'always read from excel on import
            If ExcelWorkSheet.Range(cellname).Value IsNot Nothing Then
                currentpipe.SetUDP(txtPipeUDP2Name, If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString))
            End If
        End If
        '

        'Check to see if we need to update the pipe in the drawing
        '
        If Check_Column(txtPipeUDP3) And txtPipeUDP3Name <> "" Then
            cellname = txtPipeUDP3 & CurrentExcelRow
            'always read from excel on import
            If ExcelWorkSheet.Range(cellname).Value IsNot Nothing Then
                currentpipe.SetUDP(txtPipeUDP3Name, If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString))
            End If
        End If
        '

        'Check to see if we need to update the pipe in the drawing
        '
        If Check_Column(txtPipeUDP4) And txtPipeUDP4Name <> "" Then
            cellname = txtPipeUDP4 & CurrentExcelRow
            'always read from excel on import
            If ExcelWorkSheet.Range(cellname).Value IsNot Nothing Then
                currentpipe.SetUDP(txtPipeUDP4Name, If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString))
            End If
        End If
        '

        'Resize, Update the invert, rim and sump if necessary for the pipe's start structure and end structure

        Dim aStartStructure As AECC.Interop.Pipe.AeccStructure
        Dim StartRimElevFromExcel As Double
        Dim StartStructureTopDia As Double
        Dim StartSumpFromExcel As Double
        ' This is Nothing when the pipe has no start structure, and then all start-structure
        ' columns are skipped.
        aStartStructure = currentpipe.StartStructure
        If aStartStructure IsNot Nothing Then
            DebugProc.ddebug(1, $"StartStructure:name={aStartStructure.Name},rimelev={aStartStructure.RimElevation}, sump={aStartStructure.SumpDepth}")
            'Resize the Start Structure if necessary
            If Check_Column(txtSMDiameter) AndAlso IsNumeric(ExcelWorkSheet.Range(txtSMDiameter & CurrentExcelRow).Value) Then

                Dim StartStructureTopDiaFromExcel As Double
                cellname = txtSMDiameter & CurrentExcelRow
                ' The structure size is compared as read, with no unit multiplier, against the
                ' drawing's inner diameter or width.
                StartStructureTopDiaFromExcel = ExcelWorkSheet.Range(cellname).Value

                StartStructureTopDia = aStartStructure.StructureInnerDiameterOrWidth

                If Not StartStructureTopDiaFromExcel.ApproximatelyEquals(StartStructureTopDia) Then
                    ' The structure arrives as a COM object. Its ObjectId is opened for write
                    ' so the managed resize can run, which needs a transaction open around
                    ' this call.
                    Dim objId As ObjectId = DBObject.FromAcadObject(aStartStructure)
                    Dim dbObj As DBObject = objId.GetObject(OpenMode.ForWrite)
                    CType(dbObj, Civil.DatabaseServices.Structure).ResizeStructure(PipeNtwrkPartValues, StartStructureTopDiaFromExcel)

                End If
            End If

            If Check_Column(txtSMRim) Then
                cellname = txtSMRim & CurrentExcelRow
                'always read from excel on import
                If IsNumeric(ExcelWorkSheet.Range(cellname).Value) Then
                    If CDbl(ExcelWorkSheet.Range(cellname).Value) <> aStartStructure.RimElevation Then
                        DebugProc.ddebug(1, $"RimElevation:name={aStartStructure.Name},rimelev={aStartStructure.RimElevation}, fromExcel={ExcelWorkSheet.Range(cellname).Value}, cellName={cellname}")
                        aStartStructure.RimElevation = ExcelWorkSheet.Range(cellname).Value
                        DebugProc.ddebug(1, $"RimElevation-2:rimelev={aStartStructure.RimElevation}")
                    End If
                End If
            End If
            '

            'Check to see if we need to update the sump in the drawing
            '
            If Check_Column(txtSMSump) Then
                cellname = txtSMSump & CurrentExcelRow
                'always read from excel on import
                If IsNumeric(ExcelWorkSheet.Range(cellname).Value) Then
                    If CDbl(ExcelWorkSheet.Range(cellname).Value) <> aStartStructure.SumpDepth Then
                        DebugProc.ddebug(1, $"SumpDepth:name={aStartStructure.Name},sumpDepth={aStartStructure.SumpDepth}, fromExcel={ExcelWorkSheet.Range(cellname).Value}, cellName={cellname}")
                        aStartStructure.SumpDepth = ExcelWorkSheet.Range(cellname).Value
                        DebugProc.ddebug(1, $"SumpDepth-2:sumpDepth={aStartStructure.SumpDepth}")
                    End If
                End If
            End If
            '


            'Check to see if we need to update the structure in the drawing
            '
            If Check_Column(txtSMUDP1) And txtMUDP1name <> "" Then
                cellname = txtSMUDP1 & CurrentExcelRow
                'always read from excel on import

                If If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString) <> aStartStructure.GetUdpProperty(txtMUDP1name) Then
                    aStartStructure.SetUdpProperty(txtMUDP1name, If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString))
                End If
            End If


            '
            If Check_Column(txtSMUDP2) And txtMUDP2name <> "" Then
                cellname = txtSMUDP2 & CurrentExcelRow
                'always read from excel on import

                If If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString) <> aStartStructure.GetUdpProperty(txtMUDP2name) Then
                    aStartStructure.SetUdpProperty(txtMUDP2name, If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString))
                End If
            End If
            '

            If Check_Column(txtSMUDP3) And txtMUDP3name <> "" Then
                cellname = txtSMUDP3 & CurrentExcelRow
                'always read from excel on import

                If If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString) <> aStartStructure.GetUdpProperty(txtMUDP3name) Then
                    aStartStructure.SetUdpProperty(txtMUDP3name, If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString))
                End If
            End If

            '
            If Check_Column(txtSMUDP4) And txtMUDP4name <> "" Then
                cellname = txtSMUDP4 & CurrentExcelRow
                'always read from excel on import

                If If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString) <> aStartStructure.GetUdpProperty(txtMUDP4name) Then
                    aStartStructure.SetUdpProperty(txtMUDP4name, If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString))
                End If
            End If

            DebugProc.ddebug(1, $"name={aStartStructure.Name},rimelev={aStartStructure.RimElevation}, sump={aStartStructure.SumpDepth}")
            ' Update runs once after all of this structure's columns, then the pipe is
            ' updated. The same happens again for the end structure.
            aStartStructure.Update()
            currentpipe.Update()
        End If

        Dim aEndStructure As AECC.Interop.Pipe.AeccStructure

        Dim EndRimElevFromExcel As Double
        Dim EndStructureTopDia As Double
        Dim EndSumpFromExcel As Double
        aEndStructure = currentpipe.EndStructure
        If aEndStructure IsNot Nothing Then
            DebugProc.ddebug(1, $"EndStructure:name={aEndStructure.Name},rimelev={aEndStructure.RimElevation}, sump={aEndStructure.SumpDepth}")
            'Resize the end structure if necessary
            If Check_Column(txtEMDiameter) AndAlso IsNumeric(ExcelWorkSheet.Range(txtEMDiameter & CurrentExcelRow).Value) Then

                Dim EndStructureTopDiaFromExcel As Double
                cellname = txtEMDiameter & CurrentExcelRow
                EndStructureTopDiaFromExcel = ExcelWorkSheet.Range(cellname).Value

                EndStructureTopDia = aEndStructure.StructureInnerDiameterOrWidth

                If Not EndStructureTopDiaFromExcel.ApproximatelyEquals(EndStructureTopDia) Then
                    Dim objId As ObjectId = DBObject.FromAcadObject(aEndStructure)
                    Dim dbObj As DBObject = objId.GetObject(OpenMode.ForWrite)
                    CType(dbObj, Civil.DatabaseServices.Structure).ResizeStructure(PipeNtwrkPartValues, EndStructureTopDiaFromExcel)
                End If

            End If

            '

            'Check to see if we need to update the rim elevation in the drawing
            '
            If Check_Column(txtEMRim) Then
                cellname = txtEMRim & CurrentExcelRow

                'Always read from excel on import
                If IsNumeric(ExcelWorkSheet.Range(cellname).Value) Then
                    If CDbl(ExcelWorkSheet.Range(cellname).Value) <> aEndStructure.RimElevation Then
                        aEndStructure.RimElevation = ExcelWorkSheet.Range(cellname).Value

                    End If
                End If
            End If
            '

            'Check to see if we need to update the sump in the drawing
            '
            If Check_Column(txtEMSump) Then
                cellname = txtEMSump & CurrentExcelRow
                'always read from excel on import
                If IsNumeric(ExcelWorkSheet.Range(cellname).Value) Then
                    If CDbl(ExcelWorkSheet.Range(cellname).Value) <> aEndStructure.SumpDepth Then
                        aEndStructure.SumpDepth = ExcelWorkSheet.Range(cellname).Value
                    End If
                End If
            End If
            '
            '

            'Check to see if we need to update the structure in the drawing
            '
            If Check_Column(txtEMUDP1) And txtMUDP1name <> "" Then
                cellname = txtEMUDP1 & CurrentExcelRow

                'always read from excel on import
                If If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString) <> aEndStructure.GetUdpProperty(txtMUDP1name) Then
                    aEndStructure.SetUdpProperty(txtMUDP1name, If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString))
                End If
            End If

            If Check_Column(txtEMUDP2) And txtMUDP2name <> "" Then
                cellname = txtEMUDP2 & CurrentExcelRow

                'always read from excel on import
                If If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString) <> aEndStructure.GetUdpProperty(txtMUDP2name) Then
                    aEndStructure.SetUdpProperty(txtMUDP2name, If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString))
                End If
            End If
            '

            If Check_Column(txtEMUDP3) And txtMUDP3name <> "" Then
                cellname = txtEMUDP3 & CurrentExcelRow
                'always read from excel on import

                If If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString) <> aEndStructure.GetUdpProperty(txtMUDP3name) Then
                    aEndStructure.SetUdpProperty(txtMUDP3name, If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString))
                End If
            End If

            '
            If Check_Column(txtEMUDP4) And txtMUDP4name <> "" Then
                cellname = txtEMUDP4 & CurrentExcelRow
                'always read from excel on import

                If If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString) <> aEndStructure.GetUdpProperty(txtMUDP4name) Then
                    aEndStructure.SetUdpProperty(txtMUDP4name, If(ExcelWorkSheet.Range(cellname).Value Is Nothing, "", ExcelWorkSheet.Range(cellname).Value.ToString))
                End If
            End If

            aEndStructure.Update()
            currentpipe.Update()
            DebugProc.ddebug(1, $"EndStructure-2:name={aEndStructure.Name},rimelev={aEndStructure.RimElevation}, sump={aEndStructure.SumpDepth}")
        End If


        ' This runs last, after both structures' rims and sumps are set. It covers every pipe
        ' in the group, not only this one.
        If IsCheckSumps Then
            'if we resize the structures - they now contain a FAMILY name=???? which can't be read
            'so we must read using the entity name (pipeAeccobj.name)
            For Each PipeToModify As PipeRunPipe In currentpipe.ExportPipeGroup
                Dim bChangedStart = PipeFunctions.CheckStartSump(PipeToModify.pipeAeccObj)
                Dim bChangedEnd = PipeFunctions.CheckEndSump(PipeToModify.pipeAeccObj)
            Next

        End If

    End Sub


End Class
