' Switches the form's grids between centre-of-structure and projected invert columns, fills the
' pipe part family and size drop-downs from the network's reference part list, and works out
' invert drops for each structure and the pipes attached to it. Pipe values come from a
' PipeEdit.PipeEditTable row with the same pipe name and a positive length when one exists;
' otherwise they are read from the drawing pipe through GetPipeInvertInformation, less half the
' pipe's inner height. Size drop-down bindings are cached in DropDownBindings by family name, so
' each family's size filters are read only once. Switching tabs sets or removes the binding filter
' and then rebuilds either the size combos or the structure drops. The right-click properties at
' the end hold the grid cell hit by the last right mouse press.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AECC.Interop.Pipe

Partial Public Class frmPipeEdit6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ShowCenter True shows the inverts measured at the structure centres and hides the projected
    ''' ones; False does the reverse on all three grids.
    ''' </summary>
    Private Sub DoPipeEditSettingsVisible(ShowCenter As Boolean)
        ' Each visibility is assigned only when its current value differs from the wanted one, so
        ' a column already in the right state is left alone.
        If DataGridViewPipes.Columns(pipeEditStartInvertDataGridViewTextBoxColumn.Index).Visible <> ShowCenter Then DataGridViewPipes.Columns(pipeEditStartInvertDataGridViewTextBoxColumn.Index).Visible = ShowCenter
        If DataGridViewPipes.Columns(pipeEditEndInvertDataGridViewTextBoxColumn.Index).Visible <> ShowCenter Then DataGridViewPipes.Columns(pipeEditEndInvertDataGridViewTextBoxColumn.Index).Visible = ShowCenter


        ' The projected invert columns always take the opposite state from the centre columns, so
        ' each pipe end shows either its centre invert or its projected invert, not both.
        If DataGridViewPipes.Columns(EndinvertprojectedDataGridViewTextBoxColumn.Index).Visible = ShowCenter Then DataGridViewPipes.Columns(EndinvertprojectedDataGridViewTextBoxColumn.Index).Visible = Not ShowCenter
        If DataGridViewPipes.Columns(pipeEditStartInvertProjectedDataGridViewTextBoxColumn.Index).Visible = ShowCenter Then DataGridViewPipes.Columns(pipeEditStartInvertProjectedDataGridViewTextBoxColumn.Index).Visible = Not ShowCenter


        ' The pipe grid's drop columns appear only while chkShowDrop is checked: the projected
        ' drop then shows when ShowCenter is False and the centre drop when it is True. Unchecked,
        ' both are hidden whatever ShowCenter is.
        If chkShowDrop.Checked Then
            If DataGridViewPipes.Columns(pipeEditEndStructDropDataGridViewTextBoxColumn.Index).Visible = ShowCenter Then DataGridViewPipes.Columns(pipeEditEndStructDropDataGridViewTextBoxColumn.Index).Visible = Not ShowCenter
        Else
            DataGridViewPipes.Columns(pipeEditEndStructDropDataGridViewTextBoxColumn.Index).Visible = False
        End If


        If chkShowDrop.Checked Then
            If DataGridViewPipes.Columns(pipeEditEndstructdropcenterDataGridViewTextBoxColumn.Index).Visible <> ShowCenter Then DataGridViewPipes.Columns(pipeEditEndstructdropcenterDataGridViewTextBoxColumn.Index).Visible = ShowCenter
        Else
            DataGridViewPipes.Columns(pipeEditEndstructdropcenterDataGridViewTextBoxColumn.Index).Visible = False
        End If

        ' The structure grid follows the same rule without the checkbox: the projected drop column
        ' shows when ShowCenter is False and the centre drop column when it is True.
        If DataGridViewStructures.Columns(structureEditStartStructDropDGVTextBoxColumn.Index).Visible = ShowCenter Then DataGridViewStructures.Columns(structureEditStartStructDropDGVTextBoxColumn.Index).Visible = Not ShowCenter
        If DataGridViewStructures.Columns(structureEditStartStructDropCenterDGVTextBoxColumn.Index).Visible <> ShowCenter Then DataGridViewStructures.Columns(structureEditStartStructDropCenterDGVTextBoxColumn.Index).Visible = ShowCenter


        ' In the attached-pipes grid the from and to centre inverts follow ShowCenter, and the
        ' projected from and to inverts take the opposite state.
        If dgAttachedPipes.Columns(StructureEditFromInvertAtCenter.Index).Visible <> ShowCenter Then dgAttachedPipes.Columns(StructureEditFromInvertAtCenter.Index).Visible = ShowCenter
        If dgAttachedPipes.Columns(StructureEditToInvertAtCenter.Index).Visible <> ShowCenter Then dgAttachedPipes.Columns(StructureEditToInvertAtCenter.Index).Visible = ShowCenter

        If dgAttachedPipes.Columns(StructureEditFromInvert.Index).Visible = ShowCenter Then dgAttachedPipes.Columns(StructureEditFromInvert.Index).Visible = Not ShowCenter
        If dgAttachedPipes.Columns(StructureEditToInvert.Index).Visible = ShowCenter Then dgAttachedPipes.Columns(StructureEditToInvert.Index).Visible = Not ShowCenter

    End Sub

    ''' <summary>
    ''' Refills the part family combo column of the pipe grid with the names of the network's pipe
    ''' families, so a pipe row can only pick a family the network references.
    ''' </summary>
    Private Sub LoadPartFamilies(MyNetwork As AeccPipeNetwork)
        Dim PartList As AeccPartList
        Dim Partfamily As AeccPartFamily
        Dim PartCount As Integer
        Dim pCnt As Integer
        Dim dgvcb As DataGridViewComboBoxColumn

        dgvcb = DataGridViewPipes.Columns(pipeEditPipePartFamilyDropDown.Index)
        ' Items are cleared first, so loading another network replaces the list and does not add
        ' duplicates.
        dgvcb.Items.Clear()
        PartList = MyNetwork.ReferencePartList
        PartCount = PartList.Count
        ' With an empty reference part list the loop does not run and the combo column stays
        ' empty.
        For pCnt = 0 To PartCount - 1
            Partfamily = PartList.Item(pCnt)
            ' Families of any other domain, such as structure families, are skipped.
            If Partfamily.Domain = AeccPipeNetworkDomain.aeccDomPipe Then
                dgvcb.Items.Add(Partfamily.Name())
            End If
        Next

    End Sub

    ''' <summary>
    ''' Because this handler exists and does nothing, the grid does not show its default error
    ''' dialog, and a value the grid cannot format or parse is ignored without any message.
    ''' </summary>
    Private Sub DataGridViewPipes_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridViewPipes.DataError
    End Sub

    ''' <summary>
    ''' Opens the raise or lower dialog and, only when it returns "OK", applies its amount to the
    ''' whole network through the table, with structures included when the dialog says so.
    ''' </summary>
    Private Sub cmdBulkAdjust_Click(sender As Object, e As EventArgs) Handles cmdBulkAdjust.Click
        Dim Percent As Double
        Dim bStructs As Boolean
        ' The Using block disposes the dialog once its values have been read.
        Using a3dForm As New frmPipeEditRaiseNetwork
        a3dForm.ShowDialog()
        ' Any ReturnCode other than "OK" leaves the network unchanged.
        If a3dForm.ReturnCode = "OK" Then
            Percent = a3dForm.AdjustAmount
            bStructs = a3dForm.AdjustStructures
            PipeEdit.PipeEditTable.RaiseOrLowerNetwork(Percent, bStructs)
        End If
        End Using
    End Sub

    ''' <summary>
    ''' Tab 0 holds the pipe grid, tab 1 the structure grids; each selection prepares the data that
    ''' tab shows.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex = 0 Then
            ' Only rows with a positive pipe length are shown on the pipe tab; the same length
            ' test marks table rows as pipe data in the structure methods below.
            PipeEditTableBindingSource.Filter = "pipeEditPipeLength > 0"
            ' The size combos are rebuilt after the filter is applied, so the row indexes walked
            ' by Load_All_PipeParts are those of the filtered grid.
            Load_All_PipeParts()
        ElseIf TabControl1.SelectedIndex = 1 Then
            ' Drops are recalculated before the filter is removed and then shown on the structure
            ' tab.
            UpdateMaximumStructureDrop()
            PipeEditTableBindingSource.RemoveFilter()
        Else
            PipeEditTableBindingSource.RemoveFilter()
        End If

    End Sub
    ''' <summary>
    ''' For each structure row, collects the inverts of every connected pipe at that structure and
    ''' writes the spread between the highest and lowest invert into the centre drop and projected
    ''' drop cells. For example, centre inverts of 100.50, 100.20 and 99.80 give a centre drop of
    ''' 0.70; a single pipe gives a drop of 0.
    ''' </summary>
    Private Sub UpdateMaximumStructureDrop()
        Dim StructName As String
        Dim StructDrop As Double
        Dim MaxDropCenter As Double
        Dim MaxDropProjecte As Double
        Dim MinDropCenter As Double
        Dim MinDropProjected As Double
        Dim PipeEndInvert As Double
        Dim PipeEndInvertProjected As Double

        For Each row As DataGridViewRow In DataGridViewStructures.Rows
            ' A null name becomes an empty string, which the structure lookup below treats like
            ' any other name it cannot find.
            If IsDBNull(row.Cells(structureEditStartStructnameDGVTextBoxColumn.Index).Value) Then
                StructName = ""
            Else
                StructName = row.Cells(structureEditStartStructnameDGVTextBoxColumn.Index).Value
            End If
            Dim myStructures As AeccStructures
            ' The selection form's network takes priority over the table's current network
            ' whenever the selection form exists; the same choice is made when the attached-pipes
            ' grid is filled.
            If Selectform Is Nothing Then
                myStructures = PipeEdit.PipeEditTable.CurrentPipeNetwork.Structures
            Else
                myStructures = Selectform.SelectedPipesNetwork.Structures
            End If
            Dim ConnectedPipesCount As Integer
            ' Any exception from the name lookup, for example for an empty or unknown name, counts
            ' as a structure with no connected pipes, so the row simply gets zero drops.
            Try
                ConnectedPipesCount = myStructures.Item(StructName).ConnectedPipesCount()
            Catch ex As Exception
                ConnectedPipesCount = 0
            End Try

            ' These sentinels let the first pipe set both the maximum and the minimum. With no
            ' connected pipes they stay in place, and the drops below are set to zero.
            MaxDropProjecte = Double.MinValue
            MinDropProjected = Double.MaxValue
            MaxDropCenter = Double.MinValue
            MinDropCenter = Double.MaxValue
            For PipeCount = 0 To ConnectedPipesCount - 1
                ' Each connected pipe is fetched by index from the same structure, then matched to
                ' table data by name.
                Dim ConnectedPipe As AeccPipe = ceStructure.ConnectedPipe(myStructures.Item(StructName), PipeCount)
                Dim PipeName As String = ConnectedPipe.Name()
                Dim FoundPipeData As Boolean = False
                For TableRow As Int32 = 0 To PipeEdit.PipeEditTable.Rows.Count - 1
                    Dim pipeEditRow As PipeEdit.PipeEditTableRow
                    pipeEditRow = PipeEdit.PipeEditTable.Rows(TableRow)
                    If Not pipeEditRow.IspipeEditPipeNameNull Then
                        ' Only table rows with a positive length count as pipe data, matching the
                        ' pipe tab's filter.
                        If PipeName = pipeEditRow.pipeEditPipeName And pipeEditRow.pipeEditPipeLength > 0 Then
                            Debug.WriteLine("Pipe Name: " + PipeName)
                            ' When the structure is the row's start structure its start inverts
                            ' are used; for any other name the end inverts are used.
                            If pipeEditRow.pipeEditStartStructname = StructName Then
                                CheckForMinMaxValues(pipeEditRow.pipeEditStartInvert,
                                        pipeEditRow.pipeEditStartInvertProjected,
                                        MaxDropProjecte,
                                        MinDropProjected,
                                        MaxDropCenter,
                                        MinDropCenter)
                            Else
                                CheckForMinMaxValues(pipeEditRow.pipeEditEndInvert,
                                                    pipeEditRow.pipeEditEndInvertProjected,
                                                    MaxDropProjecte,
                                                    MinDropProjected,
                                                    MaxDropCenter,
                                                    MinDropCenter)
                            End If
                            FoundPipeData = True
                            ' The first matching row ends the search, so each connected pipe
                            ' contributes one pair of inverts.
                            Exit For
                        End If
                    End If


                Next
                ' A pipe with no table row is measured from the drawing instead, so pipes outside
                ' the loaded run still count in the drop.
                If Not FoundPipeData Then
                    Dim PipeStartElevProjected As Double = 0
                    Dim PipeEndElevProjected As Double = 0
                    Dim PipeStartElevAtCenter As Double = 0
                    Dim PipeEndElevAtCenter As Double = 0
                    Dim PipeStartStructName As String = Nothing
                    Dim PipeEndStructName As String = Nothing
                    Debug.WriteLine("Pipe Name From info: " + ConnectedPipe.Name)

                    GetPipeInvertInformation(ConnectedPipe,
                                             PipeStartElevProjected,
                                             PipeEndElevProjected,
                                             PipeStartElevAtCenter,
                                             PipeEndElevAtCenter,
                                             PipeStartStructName,
                                             PipeEndStructName)
                    ' Half the inner height is subtracted from every elevation, the same offset
                    ' applied when the attached-pipes grid is filled from a drawing pipe.
                    PipeStartElevAtCenter = PipeStartElevAtCenter - (ConnectedPipe.InnerHeight / 2)
                    PipeStartElevProjected = PipeStartElevProjected - (ConnectedPipe.InnerHeight / 2)
                    PipeEndElevAtCenter = PipeEndElevAtCenter - (ConnectedPipe.InnerHeight / 2)
                    PipeEndElevProjected = PipeEndElevProjected - (ConnectedPipe.InnerHeight / 2)
                    ' The returned structure names follow the higher and lower inverts, not the
                    ' pipe's own start and end, so this test picks the higher invert when the
                    ' structure sits there and otherwise uses the lower one.
                    If PipeStartStructName = StructName Then
                        CheckForMinMaxValues(PipeStartElevAtCenter,
                                             PipeStartElevProjected,
                                             MaxDropProjecte,
                                             MinDropProjected,
                                             MaxDropCenter,
                                             MinDropCenter)
                    Else
                        CheckForMinMaxValues(PipeEndElevAtCenter,
                                             PipeEndElevProjected,
                                             MaxDropProjecte,
                                             MinDropProjected,
                                             MaxDropCenter,
                                             MinDropCenter)
                    End If
                End If

            Next
            Debug.WriteLine("Structure: " + StructName)
            Debug.WriteLine("Max Invert Center: " + MaxDropCenter.ToString("0.0000"))
            Debug.WriteLine("Min Invert Center: " + MinDropCenter.ToString("0.0000"))
            Debug.WriteLine("Max Invert Projected: " + MaxDropProjecte.ToString("0.0000"))
            Debug.WriteLine("Min Invert Projected: " + MinDropProjected.ToString("0.0000"))
            ' Max is below Min only while the sentinels are untouched, which happens when no pipe
            ' was processed.
            If MaxDropCenter < MinDropCenter Then
                row.Cells(structureEditStartStructDropCenterDGVTextBoxColumn.Index).Value = 0
                row.Cells(structureEditStartStructDropDGVTextBoxColumn.Index).Value = 0
            Else
                ' Both spreads are non-negative here, because each pipe updates the minimum and
                ' the maximum in the same call.
                row.Cells(structureEditStartStructDropCenterDGVTextBoxColumn.Index).Value = MaxDropCenter - MinDropCenter
                row.Cells(structureEditStartStructDropDGVTextBoxColumn.Index).Value = MaxDropProjecte - MinDropProjected
            End If
        Next

    End Sub

    ''' <summary>
    ''' Widens the running projected and centre ranges to include one pipe's inverts; the four ByRef
    ''' limits are owned by the caller, which resets them for each structure.
    ''' </summary>
    Private Shared Sub CheckForMinMaxValues(pipeInvertCenter As Double, pipeInvertProjected As Double, ByRef maxInvertProjected As Double, ByRef minInvertProjected As Double, ByRef maxInvertCenter As Double, ByRef minInvertCenter As Double)
        Debug.WriteLine("Pipe Invert Center: " + pipeInvertCenter.ToString("0.0000"))
        Debug.WriteLine("Pipe Invert Projected: " + pipeInvertProjected.ToString("0.0000"))
        ' The minimum and maximum tests are independent, so the first value after the sentinels
        ' becomes both limits at once.
        If pipeInvertProjected < minInvertProjected Then
            minInvertProjected = pipeInvertProjected
            Debug.WriteLine("Min Projected Found")
        End If
        If pipeInvertProjected > maxInvertProjected Then
            maxInvertProjected = pipeInvertProjected
            Debug.WriteLine("Max Projected Found")
        End If
        If pipeInvertCenter < minInvertCenter Then
            minInvertCenter = pipeInvertCenter
            Debug.WriteLine("Min Center Found")
        End If
        If pipeInvertCenter > maxInvertCenter Then
            maxInvertCenter = pipeInvertCenter
            Debug.WriteLine("Max Center Found")
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the attached-pipes grid for the structure in the current row each time the
    ''' selection changes.
    ''' </summary>
    Private Sub DataGridViewStructures_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridViewStructures.SelectionChanged
        ' No current row, as while the grid is being cleared or rebound, leaves the attached-pipes
        ' grid as it was.
        If DataGridViewStructures.CurrentRow Is Nothing Then Exit Sub
        Dim StructName As String
        If IsDBNull(DataGridViewStructures.CurrentRow.Cells(structureEditStartStructnameDGVTextBoxColumn.Index).Value) Then
            StructName = ""
        Else
            StructName = DataGridViewStructures.CurrentRow.Cells(structureEditStartStructnameDGVTextBoxColumn.Index).Value
        End If

        ' Rows are cleared before they are added, so the grid lists only pipes of the newly
        ' selected structure.
        dgAttachedPipes.Rows.Clear()
        Dim myStructures As AeccStructures
        If Selectform Is Nothing Then
            myStructures = PipeEdit.PipeEditTable.CurrentPipeNetwork.Structures
        Else
            myStructures = Selectform.SelectedPipesNetwork.Structures
        End If
        Dim ConnectedPipesCount As Integer
        ' A failed lookup leaves the grid empty instead of raising an error.
        Try
            ConnectedPipesCount = myStructures.Item(StructName).ConnectedPipesCount()
        Catch ex As Exception
            ConnectedPipesCount = 0
        End Try

        For PipeCount = 0 To ConnectedPipesCount - 1
            Dim ConnectedPipe As AeccPipe = ceStructure.ConnectedPipe(myStructures.Item(StructName), PipeCount)
            Dim PipeName As String = ConnectedPipe.Name()
            Dim FoundPipeData As Boolean = False
            ' The scan does not stop at a match, so every table row with this pipe name and a
            ' positive length adds its own grid row.
            For TableRow As Int32 = 0 To PipeEdit.PipeEditTable.Rows.Count - 1
                Dim pipeEditRow As PipeEdit.PipeEditTableRow
                pipeEditRow = PipeEdit.PipeEditTable.Rows(TableRow)
                If Not pipeEditRow.IspipeEditPipeNameNull Then
                    If PipeName = pipeEditRow.pipeEditPipeName And pipeEditRow.pipeEditPipeLength > 0 Then
                        SetConnectedPipeValuesFromPipeData(pipeEditRow)
                        FoundPipeData = True

                    End If
                End If


            Next
            ' Pipes found in no table row are shown with values read from the drawing.
            If Not FoundPipeData Then
                SetConnectedPipeValuesFromDrawingPipe(ConnectedPipe)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Adds one attached-pipes row from a table row, replacing null values with 0 for numbers and
    ''' an empty string for structure names.
    ''' </summary>
    Private Sub SetConnectedPipeValuesFromPipeData(TempPipe As PipeEdit.PipeEditTableRow)
        Dim row As Integer
        row = dgAttachedPipes.Rows.Add()
        dgAttachedPipes.Rows(row).Cells(StructureEditPipeName.Index).Value = TempPipe.pipeEditPipeName

        ' Nullness of the projected invert decides both cells: when it is null the centre invert
        ' is shown as 0 too, even if the table holds a value.
        If TempPipe.IspipeEditStartInvertProjectedNull = True Then
            dgAttachedPipes.Rows(row).Cells(StructureEditFromInvertAtCenter.Index).Value = 0
            dgAttachedPipes.Rows(row).Cells(StructureEditFromInvert.Index).Value = 0
        Else
            dgAttachedPipes.Rows(row).Cells(StructureEditFromInvertAtCenter.Index).Value = TempPipe.pipeEditStartInvert
            dgAttachedPipes.Rows(row).Cells(StructureEditFromInvert.Index).Value = TempPipe.pipeEditStartInvertProjected
        End If
        If TempPipe.IspipeEditEndInvertProjectedNull = True Then
            dgAttachedPipes.Rows(row).Cells(StructureEditToInvertAtCenter.Index).Value = 0
            dgAttachedPipes.Rows(row).Cells(StructureEditToInvert.Index).Value = 0
        Else
            dgAttachedPipes.Rows(row).Cells(StructureEditToInvertAtCenter.Index).Value = TempPipe.pipeEditEndInvert
            dgAttachedPipes.Rows(row).Cells(StructureEditToInvert.Index).Value = TempPipe.pipeEditEndInvertProjected
        End If

        If TempPipe.IspipeEditPipeLengthNull = True Then
            dgAttachedPipes.Rows(row).Cells(StructureEditPipeLength.Index).Value = 0
        Else
            dgAttachedPipes.Rows(row).Cells(StructureEditPipeLength.Index).Value = TempPipe.pipeEditPipeLength
        End If
        ' Shape type, diameter, height and width are copied without null checks, unlike the fields
        ' above.
        dgAttachedPipes.Rows(row).Cells(StructureEditPipeType.Index).Value = TempPipe.pipeEditPipeShapeType
        dgAttachedPipes.Rows(row).Cells(StructureEditDiameter.Index).Value = TempPipe.pipeEditPipeDiameterValue

        dgAttachedPipes.Rows(row).Cells(StructureEditHeight.Index).Value = TempPipe.pipeEditPipeHeightValue
        dgAttachedPipes.Rows(row).Cells(StructureEditWidth.Index).Value = TempPipe.pipeEditPipeWidthValue

        If TempPipe.IspipeEditStartStructnameNull = True Then
            dgAttachedPipes.Rows(row).Cells(StructureEditFromStructure.Index).Value = ""
        Else
            dgAttachedPipes.Rows(row).Cells(StructureEditFromStructure.Index).Value = TempPipe.pipeEditStartStructname
        End If
        If TempPipe.IspipeEditEndStructNameNull = True Then
            dgAttachedPipes.Rows(row).Cells(StructureEditEndStructure.Index).Value = ""
        Else
            dgAttachedPipes.Rows(row).Cells(StructureEditEndStructure.Index).Value = TempPipe.pipeEditEndStructName
        End If


    End Sub
    ''' <summary>
    ''' Adds one attached-pipes row from a drawing pipe, turning its elevations into inverts by
    ''' taking off half the inner height.
    ''' </summary>
    Private Sub SetConnectedPipeValuesFromDrawingPipe(TempPipe As AeccPipe)
        Dim row As Integer
        Dim PipeStartElevProjected As Double = 0
        Dim PipeEndElevProjected As Double = 0
        Dim PipeStartElevAtCenter As Double = 0
        Dim PipeEndElevAtCenter As Double = 0
        Dim PipeStartStructName As String = Nothing
        Dim PipeEndStructName As String = Nothing

        ' The elevations come back ordered by height, so the From columns always hold the higher
        ' end and the To columns the lower end, whatever the pipe's drawn direction.
        GetPipeInvertInformation(TempPipe,
                                             PipeStartElevProjected,
                                             PipeEndElevProjected,
                                             PipeStartElevAtCenter,
                                             PipeEndElevAtCenter,
                                             PipeStartStructName,
                                             PipeEndStructName
                                             )
        row = dgAttachedPipes.Rows.Add()
        dgAttachedPipes.Rows(row).Cells(StructureEditPipeName.Index).Value = TempPipe.Name

        dgAttachedPipes.Rows(row).Cells(StructureEditFromInvert.Index).Value = PipeStartElevProjected - (TempPipe.InnerHeight / 2)
        dgAttachedPipes.Rows(row).Cells(StructureEditToInvert.Index).Value = PipeEndElevProjected - (TempPipe.InnerHeight / 2)

        ' Length here is the pipe's 3D length, while the table rows supply their stored pipe
        ' length.
        dgAttachedPipes.Rows(row).Cells(StructureEditPipeLength.Index).Value = TempPipe.Length3D
        ' The swept shape is written as its numeric code, so the type column holds a number such
        ' as 3, not a name.
        dgAttachedPipes.Rows(row).Cells(StructureEditPipeType.Index).Value = TempPipe.SweptShape.ToString("0")
        dgAttachedPipes.Rows(row).Cells(StructureEditDiameter.Index).Value = TempPipe.InnerDiameterOrWidth
        If TempPipe.SweptShape() = 3 Then
            dgAttachedPipes.Rows(row).Cells(StructureEditHeight.Index).Value = TempPipe.InnerHeight
            dgAttachedPipes.Rows(row).Cells(StructureEditWidth.Index).Value = TempPipe.InnerDiameterOrWidth
        Else
            dgAttachedPipes.Rows(row).Cells(StructureEditHeight.Index).Value = TempPipe.InnerHeight
            dgAttachedPipes.Rows(row).Cells(StructureEditWidth.Index).Value = TempPipe.InnerDiameterOrWidth
        End If

        dgAttachedPipes.Rows(row).Cells(StructureEditFromInvertAtCenter.Index).Value = PipeStartElevAtCenter - (TempPipe.InnerHeight / 2)
        dgAttachedPipes.Rows(row).Cells(StructureEditToInvertAtCenter.Index).Value = PipeEndElevAtCenter - (TempPipe.InnerHeight / 2)

        dgAttachedPipes.Rows(row).Cells(StructureEditFromStructure.Index).Value = PipeStartStructName
        dgAttachedPipes.Rows(row).Cells(StructureEditEndStructure.Index).Value = PipeEndStructName


    End Sub
    ''' <summary>
    ''' Returns both ends' elevations at the structure centres and projected to the structure walls,
    ''' along with the names of the structures at those ends, with the higher end always reported as
    ''' the start.
    ''' </summary>
    Private Shared Sub GetPipeInvertInformation(TempPipe As AeccPipe,
                                                ByRef StartElevProjected As Double,
                                                ByRef EndElevProjected As Double,
                                                ByRef StartElevAtCenter As Double,
                                                ByRef EndElevAtCenter As Double,
                                                ByRef StartStructName As String,
                                                ByRef EndStructName As String)

        ' Returns Inverts Projected, Inverts At Center, and Structure Names
        ' Larger elevation value is start invert - Drop is in pipe drop direction
        ' Does Not work for Elliptical Pipes ( too much error )
        ' Not certain why no Structure results in error - added checking for Start Structure = Nothing
        Dim PipeSlope As Double
        ' The callers subtract half the inner height from these elevations to get inverts.
        Dim ElevDiff As Double
        Dim PipeLength As Double
        Dim Delta As Double
        Dim PipeStartElev As Double
        Dim PipeEndElev As Double

        ElevDiff = TempPipe.StartPoint.Z - TempPipe.EndPoint.Z
        PipeLength = TempPipe.Length2D       'dont want inverts at center so use length2d for slope
        ' Slope is the absolute rise over the 2D length, for example 1.00 over 50 giving 0.02; a
        ' Length2D of zero gives an infinite or NaN slope, because dividing Doubles does not
        ' throw.
        PipeSlope = System.Math.Abs(ElevDiff / PipeLength)

        ' Equal elevations take the Else branch, where the slope is 0, so each projected value
        ' equals its centre value.
        If TempPipe.StartPoint.Z > TempPipe.EndPoint.Z Then
            StartElevAtCenter = TempPipe.StartPoint.Z
            EndElevAtCenter = TempPipe.EndPoint.Z
            If TempPipe.StartStructure IsNot Nothing Then
                ' Moving half the structure's inner width along the slope lowers the upper end:
                ' with start Z 101.00, slope 0.02 and a structure 1.2 wide, Delta is 0.012 and the
                ' projected start is 100.988.
                Delta = (TempPipe.StartStructure.StructureInnerDiameterOrWidth / 2) * PipeSlope
                StartElevProjected = System.Math.Round(StartElevAtCenter - Delta, 3)
                StartStructName = TempPipe.StartStructure.Name

            Else
                StartElevProjected = StartElevAtCenter
            End If
            If TempPipe.EndStructure IsNot Nothing Then
                Delta = (TempPipe.EndStructure.StructureInnerDiameterOrWidth / 2) * PipeSlope
                ' The lower end is raised by its structure's half width times the slope, for
                ' example 100.00 plus 0.015 for a structure 1.5 wide, giving 100.015, rounded to
                ' three decimals.
                EndElevProjected = System.Math.Round(EndElevAtCenter + Delta, 3)
                EndStructName = TempPipe.EndStructure.Name

            Else
                ' With no structure at an end, its projected value equals its centre value and its
                ' structure name keeps whatever the caller passed in, which the callers here set
                ' to Nothing.
                EndElevProjected = EndElevAtCenter
            End If
        Else ' End Invert is larger 
            ' The pipe's end point is higher here, so it becomes the reported start and the pipe's
            ' start point becomes the reported end.
            StartElevAtCenter = TempPipe.EndPoint.Z
            EndElevAtCenter = TempPipe.StartPoint.Z
            If TempPipe.StartStructure IsNot Nothing Then
                Delta = (TempPipe.StartStructure.StructureInnerDiameterOrWidth / 2) * PipeSlope
                EndElevProjected = System.Math.Round(EndElevAtCenter + Delta, 3)
                ' The pipe's own start structure is reported as the end structure, because its end
                ' of the pipe is the lower one.
                EndStructName = TempPipe.StartStructure.Name

            Else
                EndElevProjected = EndElevAtCenter
            End If
            If TempPipe.EndStructure IsNot Nothing Then
                Delta = (TempPipe.EndStructure.StructureInnerDiameterOrWidth / 2) * PipeSlope
                StartElevProjected = System.Math.Round(StartElevAtCenter - Delta, 3)
                ' The pipe's end structure likewise becomes the reported start structure, and its
                ' projection lowers the higher elevation.
                StartStructName = TempPipe.EndStructure.Name
            Else
                StartElevProjected = StartElevAtCenter
            End If
        End If
    End Sub

    ''' <summary>
    ''' Binds the size combo of pipe row i to a list of sizes for the family chosen in that row,
    ''' building the list from the family's size filters the first time that family is seen.
    ''' </summary>
    Private Sub PipeDiameterCombo(i As Integer)
        Dim ShapeCode As Integer
        Dim frank As AeccPartFamily
        Dim dg As DropDownData.DropDownStringRow
        Dim dgvcb As DataGridViewComboBoxCell
        Dim partsizefiltercollection As AeccPartSizeFilters
        Dim partsizefilter As AeccPartSizeFilter
        Dim Partsizename As String
        Dim Partsize As Double
        Dim PartsizeW As Double
        Dim PartsizeH As Double
        Dim FamilyName As String
        Dim partunits As String
        Dim cnt As Integer
        Dim Partsizeindexcount As Integer
        Dim bs As BindingSource

        frank = Nothing
        dgvcb = DataGridViewPipes.Rows(i).Cells(pipeEditPipeDiameterDropDown.Index)
        ' Rows with no family chosen keep their current size combo binding.
        If DataGridViewPipes.Rows(i).Cells(pipeEditPipePartFamilyDropDown.Index).Value Is DBNull.Value Then Exit Sub
        If DataGridViewPipes.Rows(i).Cells(pipeEditPipePartFamilyDropDown.Index).Value = "" Then Exit Sub
        FamilyName = DataGridViewPipes.Rows(i).Cells(pipeEditPipePartFamilyDropDown.Index).Value
        ' Families already in DropDownBindings reuse their cached BindingSource, so later calls
        ' skip the size filters.
        If Not DropDownBindings.Contains(FamilyName) Then
            Dim Ee As New DropDownData
            If frank Is Nothing Then
                Dim partcnt As Integer = PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Count - 1
                ' The search does not stop at a match, so when several families share the name,
                ' the last one wins.
                For cnt = 0 To partcnt
                    If PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Item(cnt).Name() = FamilyName Then
                        frank = PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Item(cnt)
                    End If
                Next
            Else
                If frank.Name <> FamilyName Then
                    Dim partcnt As Integer = PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Count - 1
                    For cnt = 0 To partcnt
                        If PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Item(cnt).Name() = FamilyName Then
                            frank = PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Item(cnt)
                        End If
                    Next
                End If
            End If
            If frank IsNot Nothing Then
                partsizefiltercollection = frank.SizeFilters
                Partsizeindexcount = partsizefiltercollection.Count
                For cnt = 0 To Partsizeindexcount - 1
                    partsizefilter = partsizefiltercollection.Item(cnt)
                    Partsizename = partsizefilter.Name()
                    ' When both the 402 and 403 lookups succeed, the size is taken as shape code 3
                    ' with two values; any exception falls back to the single 401 value with shape
                    ' code 0.
                    Try
                        PartsizeW = partsizefilter.PartDataRecord().FindByContext(402).Tag
                        PartsizeH = partsizefilter.PartDataRecord().FindByContext(403).Tag
                        partunits = partsizefilter.PartDataRecord().FindByContext(402).Units
                        ShapeCode = 3
                    Catch ex As Exception
                        Partsize = partsizefilter.PartDataRecord().FindByContext(401).Tag
                        partunits = partsizefilter.PartDataRecord().FindByContext(401).Units
                        ShapeCode = 0
                    End Try

                    ' Sizes in mm are divided by 1000 and sizes in inch by 12, so 300 mm becomes
                    ' 0.3 and 12 inch becomes 1; any other unit string is kept as read.
                    If partunits = "mm" Then
                        If ShapeCode = 3 Then
                            PartsizeW = PartsizeW / 1000
                            PartsizeH = PartsizeH / 1000

                        Else : Partsize = Partsize / 1000

                        End If
                    End If
                    If partunits = "inch" Then
                        If ShapeCode = 3 Then
                            PartsizeW = PartsizeW / 12
                            PartsizeH = PartsizeH / 12

                        Else : Partsize = Partsize / 12

                        End If
                    End If
                    dg = Ee.DropDownString.NewRow
                    If ShapeCode = 3 Then

                        ' Two-value sizes are coded height then width, so a height of 2 and a
                        ' width of 3 give the value "2x3", which is what the combo stores in the
                        ' cell.
                        dg.DataCode = PartsizeH.ToString + "x" + PartsizeW.ToString

                    Else : dg.DataCode = Partsize.ToString

                    End If
                    dg.DisplayValue = Partsizename
                    dg.PipeShapeCodeType = ShapeCode
                    Ee.DropDownString.Rows.Add(dg)
                    ' Any exception from AddSizeDescription is ignored, so one rejected
                    ' description does not stop the remaining sizes from loading.
                    Try
                        If ShapeCode = 3 Then
                            PipeEdit.PipeEditTable.AddSizeDescription(Partsizename, PartsizeH.ToString + "x" + PartsizeW.ToString)
                        Else : PipeEdit.PipeEditTable.AddSizeDescription(Partsizename, Partsize.ToString)

                        End If
                    Catch ex As Exception

                    End Try
                Next
                bs = New BindingSource
                bs.DataSource = Ee
                bs.DataMember = "dropdownstring"
                ' The family name is the cache key, so each family is added once and shares one
                ' BindingSource across all rows that use it.
                DropDownBindings.Add(New DropDownBindingsStructure With {
                                    .PartName = FamilyName,
                                    .BS = bs,
                                    .DDDAta = Ee
                                    }, FamilyName)
            End If

        Else
            bs = CType(DropDownBindings(FamilyName), DropDownBindingsStructure).BS
        End If


        ' If no family matched the name, bs is still Nothing here and the cell is left with no
        ' data source.
        dgvcb.DataSource = bs
        dgvcb.DisplayMember = "DisplayValue"
        dgvcb.ValueMember = "DataCode"


    End Sub
    ''' <summary>
    ''' Rebinds the size combo of every pipe grid row, with each family's sizes loaded at most once
    ''' through the cache.
    ''' </summary>
    Private Sub Load_All_PipeParts()
        Dim i As Integer
        For i = 0 To DataGridViewPipes.RowCount - 1
            PipeDiameterCombo(i)
        Next
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs)
        DataGridViewPipes.Refresh()
    End Sub
    ''' <summary>
    ''' Committing on the dirty event makes a combo choice take effect at once, so other code
    ''' reading the row sees the new family or size before the cell loses focus.
    ''' </summary>
    Private Sub DataGridViewPipes_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles DataGridViewPipes.CurrentCellDirtyStateChanged
        'This forces the change event for the DropDownList to fire before the Cell loses focus.
        Dim column As DataGridViewColumn = DataGridViewPipes.Columns(DataGridViewPipes.CurrentCell.ColumnIndex)
        ' Only combo columns are committed; text cells keep the usual commit on leaving the cell.
        If TypeOf column Is DataGridViewComboBoxColumn And DataGridViewPipes.IsCurrentCellDirty Then
            DataGridViewPipes.CommitEdit(DataGridViewDataErrorContexts.Commit)
            Dim x As System.Windows.Forms.DataGridViewComboBoxCell =
            DataGridViewPipes.CurrentCell
            ' The value is read after CommitEdit, so it is the newly chosen item; it is written
            ' back to the row cell and the current cell before the edit is ended.
            Dim SelectedValue = x.Value.ToString
            If column.Index = pipeEditPipePartFamilyDropDown.Index Then
                DataGridViewPipes.Rows(DataGridViewPipes.CurrentCell.RowIndex).Cells(pipeEditPipePartFamilyDropDown.Index).Value = SelectedValue
            ElseIf column.Index = pipeEditPipeDiameterDropDown.Index Then
                DataGridViewPipes.Rows(DataGridViewPipes.CurrentCell.RowIndex).Cells(pipeEditPipeDiameterDropDown.Index).Value = SelectedValue
            End If
            x.Value = SelectedValue
            DataGridViewPipes.EndEdit()


        End If
    End Sub

    ''' <summary>
    ''' Saves the tab settings, asks about unsaved table changes, then hides this form and opens the
    ''' run selection dialog.
    ''' </summary>
    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click
        Dim msgAnswer As MsgBoxResult
        qF_SaveTabSettingsToDictonary()


        If Me.PipeEdit.HasChanges() Then
            msgAnswer = MsgBox("Save changes to your current network?", vbYesNoCancel)
            ' Cancel leaves the form open with nothing else done; No goes on without saving, so
            ' the changes are dropped from view when the new dialog opens.
            If msgAnswer = vbCancel Then
                Exit Sub
            End If
            If msgAnswer = vbYes Then
                Me.PipeEdit.PipeEditTable.SaveData()
            End If
        End If
        ' ReturnCode is set before the form hides, so whatever reads it sees "CLOSE" even though
        ' the form was only hidden.
        ReturnCode = "CLOSE"
        Me.Hide()
        Dim SelectRunForm As frmPipeEdit4SelectRun
        SelectRunForm = New frmPipeEdit4SelectRun(HelpTopic)
        ' The dialog is shown modally through the AutoCAD application, so this handler does not
        ' return until it closes.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(SelectRunForm)
    End Sub

    ''' <summary>
    ''' Stores the row and column under a right mouse press for later context actions; left presses
    ''' leave the stored values unchanged.
    ''' </summary>
    Private Sub DataGridViewPipes_MouseDown(sender As Object, e As MouseEventArgs) Handles DataGridViewPipes.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            e_Button = e.Button
            Dim hti As DataGridView.HitTestInfo = DataGridViewPipes.HitTest(e.X,
        e.Y)
            ' HitTest gives -1 for a row or column when the press is outside the cells, such as on
            ' a header or empty space.
            RightClickColumnNumber = hti.ColumnIndex
            RightClickRowNumber = hti.RowIndex
        End If

    End Sub
    ''' <summary>
    ''' Holds the row index from the last right press, which may be -1.
    ''' </summary>
    Private Property RightClickRowNumber() As Integer
        Get
            Return _RightClickRowNumber
        End Get
        Set(ByVal value As Integer)
            _RightClickRowNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the column index from the last right press, which may be -1.
    ''' </summary>
    Private Property RightClickColumnNumber() As Integer
        Get
            Return _RightClickColumnNumber
        End Get
        Set(ByVal value As Integer)
            _RightClickColumnNumber = value
        End Set
    End Property
    Private Property SelectedCellRows() As List(Of Integer)
        Get
            Return _SelectedCellRows
        End Get
        Set(ByVal value As List(Of Integer))
            _SelectedCellRows = value
        End Set
    End Property
    Private Property AllowRightClickColumns() As List(Of Integer)
        Get
            Return _AllowRightClickColumns
        End Get
        Set(ByVal value As List(Of Integer))
            _AllowRightClickColumns = value
        End Set
    End Property
    Private Property MultiSelectActivated() As Boolean
        Get
            Return _MultiSelectActivated
        End Get
        Set(ByVal value As Boolean)
            _MultiSelectActivated = value
        End Set
    End Property
End Class
