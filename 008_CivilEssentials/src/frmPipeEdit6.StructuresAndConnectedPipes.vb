' Part of the pipe-edit form that carries the settings from its option controls into the shared
' pipe-edit table, switches the grids between centre-line and projected invert columns, and works
' out structure drops and the list of pipes attached to a structure. Pipe data comes first from
' PipeEdit.PipeEditTable; when a connected pipe has no table row with a positive length, its
' values are computed from the drawing pipe by GetPipeInvertInformation. Structures are looked up
' in Selectform's network when that form exists, otherwise in the table's current network.
' UpdateMaximumStructureDrop runs when the second tab is chosen, and the attached-pipe grid is
' rebuilt each time the selected structure row changes.
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land
Imports Microsoft.VisualBasic.Logging

Partial Public Class frmPipeEdit6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the option controls into the table's Settings_ properties as fixed strings or
    ''' numbers, and does nothing until IsInitializeCompleted is True, so events raised while the
    ''' form is still being built change no settings.
    ''' </summary>
    Public Sub DoPipeEditSettings()
        ' Each radio group is tested one button at a time; if no button in a group is checked, the
        ' earlier setting is kept.
        If IsInitializeCompleted = True Then
            If rbHoldGradeUpstream.Checked = True Then
                PipeEdit.PipeEditTable.Settings_HoldGrade = "UPSTREAM"
            End If
            If rbHoldGradeDownstream.Checked = True Then
                PipeEdit.PipeEditTable.Settings_HoldGrade = "DOWNSTREAM"
            End If
            If rbNoHoldGrade.Checked = True Then
                PipeEdit.PipeEditTable.Settings_HoldGrade = "NOHOLD"
            End If
            If rbHoldDifferences.Checked = True Then
                PipeEdit.PipeEditTable.Settings_HoldDifferences = "Hold Difference"
            End If
            If rbEnforceMinimum.Checked = True Then
                PipeEdit.PipeEditTable.Settings_HoldDifferences = "Enforce Minimums"
            End If
            ' Text that is not numeric leaves the hold-difference amount as it was, so a
            ' half-typed entry does not throw from CDbl.
            If IsNumeric(TextBox1.Text) = True Then
                PipeEdit.PipeEditTable.Settings_HoldDifferenceAmount = CDbl(TextBox1.Text)
            End If
            ' An empty combo text keeps the previous sump, resize and propagation settings rather
            ' than clearing them.
            If cboSumpSettings.Text <> "" Then
                PipeEdit.PipeEditTable.Settings_Sump = cboSumpSettings.Text
            End If
            If cboSizeChangeCausesInvertOrObvert.Text <> "" Then
                PipeEdit.PipeEditTable.Settings_ResizePipe = cboSizeChangeCausesInvertOrObvert.Text
            End If
            If cboResizePropogation.Text <> "" Then
                PipeEdit.PipeEditTable.Settings_ResizeOther = cboResizePropogation.Text
            End If
            If rbSlopeAdjustStart.Checked = True Then
                PipeEdit.PipeEditTable.Settings_Slope = "Adjust Start"
            End If
            If rbSlopeAjustEnd.Checked = True Then
                PipeEdit.PipeEditTable.Settings_Slope = "Adjust End"
            End If
            ' The display choice also drives column visibility, so the grids switch between
            ' centre-line and projected inverts as soon as the setting changes.
            If rbShowProjected.Checked = True Then
                PipeEdit.PipeEditTable.Settings_ShowCenter = False
                DoPipeEditSettingsVisible(False)
            End If
            If rbShowCenter.Checked = True Then
                PipeEdit.PipeEditTable.Settings_ShowCenter = True
                DoPipeEditSettingsVisible(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Centre-line columns follow ShowCenter and projected columns follow its opposite in the pipe
    ''' grid, the structure grid and the attached-pipe grid. Each column is assigned only when its
    ''' state differs, so a column already in the right state is left untouched.
    ''' </summary>
    Private Sub DoPipeEditSettingsVisible(ByVal ShowCenter As Boolean)

        If DataGridViewPipes.Columns(pipeEditStartInvertDataGridViewTextBoxColumn.Index).Visible <> ShowCenter Then
            DataGridViewPipes.Columns(pipeEditStartInvertDataGridViewTextBoxColumn.Index).Visible = ShowCenter
        End If
        If DataGridViewPipes.Columns(pipeEditEndInvertDataGridViewTextBoxColumn.Index).Visible <> ShowCenter Then
            DataGridViewPipes.Columns(pipeEditEndInvertDataGridViewTextBoxColumn.Index).Visible = ShowCenter
        End If
        ' This test is the reverse of the one above: the projected column is visible exactly when
        ' ShowCenter is False, so it is hidden when it already matches ShowCenter.
        If DataGridViewPipes.Columns(EndinvertprojectedDataGridViewTextBoxColumn.Index).Visible = ShowCenter Then
            DataGridViewPipes.Columns(EndinvertprojectedDataGridViewTextBoxColumn.Index).Visible = Not ShowCenter
        End If
        If DataGridViewPipes.Columns(pipeEditStartInvertProjectedDataGridViewTextBoxColumn.Index).Visible = ShowCenter Then
            DataGridViewPipes.Columns(pipeEditStartInvertProjectedDataGridViewTextBoxColumn.Index).Visible = Not ShowCenter
        End If
        ' Drop columns are shown only while chkShowDrop is checked; when it is unchecked, both
        ' drop columns are hidden whatever ShowCenter is.
        If chkShowDrop.Checked = True Then
            If DataGridViewPipes.Columns(pipeEditEndStructDropDataGridViewTextBoxColumn.Index).Visible = ShowCenter Then
                DataGridViewPipes.Columns(pipeEditEndStructDropDataGridViewTextBoxColumn.Index).Visible = Not ShowCenter
            End If
        Else
            DataGridViewPipes.Columns(pipeEditEndStructDropDataGridViewTextBoxColumn.Index).Visible = False
        End If
        ' The centre drop column follows ShowCenter, while the projected drop column above follows
        ' its opposite, so at most one drop column is visible at a time.
        If chkShowDrop.Checked = True Then
            If DataGridViewPipes.Columns(pipeEditEndstructdropcenterDataGridViewTextBoxColumn.Index).Visible <> ShowCenter Then
                DataGridViewPipes.Columns(pipeEditEndstructdropcenterDataGridViewTextBoxColumn.Index).Visible = ShowCenter
            End If
        Else
            DataGridViewPipes.Columns(pipeEditEndstructdropcenterDataGridViewTextBoxColumn.Index).Visible = False
        End If

        'right table Grid View
        If DataGridViewStructures.Columns(structureEditStartStructDropDGVTextBoxColumn.Index).Visible = ShowCenter Then
            DataGridViewStructures.Columns(structureEditStartStructDropDGVTextBoxColumn.Index).Visible = Not ShowCenter
        End If
        ' The structure grid keeps the same pairing as the pipe grid: the projected drop column is
        ' shown for projected mode, and the centre drop column for centre mode.
        If DataGridViewStructures.Columns(structureEditStartStructDropCenterDGVTextBoxColumn.Index).Visible <> ShowCenter Then
            DataGridViewStructures.Columns(structureEditStartStructDropCenterDGVTextBoxColumn.Index).Visible = ShowCenter
        End If
        If dgAttachedPipes.Columns(StructureEditFromInvertAtCenter.Index).Visible <> ShowCenter Then
            dgAttachedPipes.Columns(StructureEditFromInvertAtCenter.Index).Visible = ShowCenter
        End If
        If dgAttachedPipes.Columns(StructureEditToInvertAtCenter.Index).Visible <> ShowCenter Then
            dgAttachedPipes.Columns(StructureEditToInvertAtCenter.Index).Visible = ShowCenter
        End If

        If dgAttachedPipes.Columns(StructureEditFromInvert.Index).Visible = ShowCenter Then
            dgAttachedPipes.Columns(StructureEditFromInvert.Index).Visible = Not ShowCenter
        End If
        If dgAttachedPipes.Columns(StructureEditToInvert.Index).Visible = ShowCenter Then
            dgAttachedPipes.Columns(StructureEditToInvert.Index).Visible = Not ShowCenter
        End If

    End Sub

    ''' <summary>
    ''' Fills the part-family drop-down column of the pipe grid with the names of the pipe-domain
    ''' families in the network's reference part list. Structure families in the same list are
    ''' skipped.
    ''' </summary>
    Private Sub LoadPartFamilies(ByVal MyNetwork As AeccPipeNetwork)

        Dim PartFamiliesPipe As AeccPartList
        Dim myPartFamily As AeccPartFamily
        Dim myCounter As Integer


        Dim CmbPipePartFamiliesPipe As DataGridViewComboBoxColumn
        CmbPipePartFamiliesPipe = DataGridViewPipes.Columns(pipeEditPipePartFamilyDropDown.Index)

        ' The items are cleared first so that loading again, for example for another network, does
        ' not add the same names twice.
        CmbPipePartFamiliesPipe.Items.Clear()


        PartFamiliesPipe = MyNetwork.ReferencePartList


        ' The part list is read by zero-based index; an empty list leaves the drop-down with no
        ' choices.
        For myCounter = 0 To PartFamiliesPipe.Count - 1
            myPartFamily = PartFamiliesPipe.Item(myCounter)
            If myPartFamily.Domain = AeccPipeNetworkDomain.aeccDomPipe Then
                CmbPipePartFamiliesPipe.Items.Add(myPartFamily.Name)
            End If

        Next



    End Sub

    ''' <summary>
    ''' Because this handler is attached, the grid does not show its default error dialog; format or
    ''' commit errors in pipe cells are dropped with nothing shown or logged.
    ''' </summary>
    Private Sub DataGridViewPipes_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridViewPipes.DataError


    End Sub

#Region "Show Inv Elev Form"
    ''' <summary>
    ''' Opens the raise/lower dialog modally and changes the network only when that dialog reports
    ''' "OK". The amount and the structure flag are read before the Using block disposes the dialog.
    ''' </summary>
    Private Sub cmdBulkAdjust_Click(sender As Object, e As EventArgs) Handles cmdBulkAdjust.Click

        Using frmrs As New frmPipeEditRaiseNetwork

        frmrs.ShowDialog()

        ' The elevation change and whether structures move too are passed straight to
        ' RaiseOrLowerNetwork, which applies them to the table's network.
        If frmrs.ReturnCode = "OK" Then
            Dim ElevationChangeAmount As Double
            ElevationChangeAmount = frmrs.AdjustAmount
            Dim RaiseStructures As Boolean
            RaiseStructures = frmrs.AdjustStructures
            PipeEdit.PipeEditTable.RaiseOrLowerNetwork(ElevationChangeAmount, RaiseStructures)
        End If
        End Using
    End Sub
#End Region

#Region "Update Structures Grid View Data"

    ''' <summary>
    ''' Switching tabs changes which pipe rows the shared binding source shows and refreshes data
    ''' for the tab being opened.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' The pipe tab shows only rows with a positive pipeEditPipeLength and then reloads the
        ' pipe parts; every other tab removes the filter so all rows are visible again.
        If TabControl1.SelectedIndex = 0 Then
            PipeEditTableBindingSource.Filter = "pipeEditPipeLength > 0"
            Load_All_PipeParts()
        ElseIf TabControl1.SelectedIndex = 1 Then
            UpdateMaximumStructureDrop()
            PipeEditTableBindingSource.RemoveFilter()
        Else
            PipeEditTableBindingSource.RemoveFilter()
        End If

    End Sub

    ''' <summary>
    ''' For every structure row, finds the highest and lowest invert among its connected pipes and
    ''' writes the difference as the drop, once for centre-line inverts and once for projected
    ''' inverts. For example, centre inverts of 100.50 and 99.80 at one structure give a centre drop
    ''' of 0.70.
    ''' </summary>
    Private Sub UpdateMaximumStructureDrop()
        'See if all of the connected pipes with length are attached
        For Each row As DataGridViewRow In DataGridViewStructures.Rows

            Dim Name As String
            ' A DBNull structure name becomes an empty string; the lookup below then usually
            ' fails, and the row gets a drop of zero.
            If IsDBNull(row.Cells(structureEditStartStructnameDGVTextBoxColumn.Index).Value) Then
                Name = ""
            Else
                Name = row.Cells(structureEditStartStructnameDGVTextBoxColumn.Index).Value
            End If
            Dim MyStruct As AeccStructures
            ' Structures come from the selection form's network when that form exists, otherwise
            ' from the table's current network; this lookup is repeated for each row.
            If Selectform Is Nothing Then
                MyStruct = PipeEdit.PipeEditTable.CurrentPipeNetwork.Structures
            Else
                MyStruct = Selectform.SelectedPipesNetwork.Structures
            End If
            Dim ConnectedCount As Integer
            ' A name that Item cannot resolve throws; the Catch turns that into zero connected
            ' pipes instead of stopping the loop over rows.
            Try
                ConnectedCount = MyStruct.Item(Name).ConnectedPipesCount
            Catch ex As Exception
                ConnectedCount = 0
            End Try

            Dim Counter As Integer
            Dim CounterTwo As Integer
            Dim MyRowx As PipeEdit.PipeEditTableRow
            Dim TempPipe As AeccPipe
            Dim TempPipeName As String
            Dim FoundInTable As Boolean
            ' These are seeded with opposite extremes so the first checked pipe sets each range.
            ' If no pipe is checked, the drops below are set to zero.
            Dim MaxInvertProjected As Double = Double.MinValue
            Dim MinInvertProjected As Double = Double.MaxValue
            Dim MaxInvertCenter As Double = Double.MinValue
            Dim MinInvertCenter As Double = Double.MaxValue

            ' Each connected pipe is taken by index through ceStructure.ConnectedPipe; its invert
            ' is read from the edit table when possible, so unsaved edits are included.
            For Counter = 0 To ConnectedCount - 1
                TempPipe = ceStructure.ConnectedPipe(MyStruct.Item(Name), Counter)
                TempPipeName = TempPipe.Name
                FoundInTable = False
                ' Only table rows with a name and a positive length count, and the first match
                ' ends the search, so one pipe adds one value pair.
                For CounterTwo = 0 To PipeEdit.PipeEditTable.Rows.Count - 1
                    MyRowx = CType(PipeEdit.PipeEditTable.Rows(CounterTwo), PipeEdit.PipeEditTableRow)
                    If MyRowx.IspipeEditPipeNameNull() = False Then
                        If TempPipeName = MyRowx.pipeEditPipeName And MyRowx.pipeEditPipeLength > 0 Then
                            ' When the row's start structure is this structure, start inverts are
                            ' used; any other case takes the end inverts, on the basis that the
                            ' pipe's other end is this structure.
                            If MyRowx.pipeEditStartStructname = Name Then
                                CheckForMinMaxValues(MyRowx.pipeEditStartInvert, MyRowx.pipeEditStartInvertProjected, MaxInvertProjected, MinInvertProjected, MaxInvertCenter, MinInvertCenter)
                            Else
                                CheckForMinMaxValues(MyRowx.pipeEditEndInvert, MyRowx.pipeEditEndInvertProjected, MaxInvertProjected, MinInvertProjected, MaxInvertCenter, MinInvertCenter)
                            End If
                            FoundInTable = True
                            Exit For
                        End If
                    End If
                Next
                ' A pipe with no usable table row is measured from the drawing instead. Its
                ' centre-line elevations have half the inner height taken off so they are inverts
                ' comparable with the table values.
                If FoundInTable = False Then
                    Dim TempStartElevProjected As Double = 0
                    Dim TempEndElevProjected As Double = 0
                    Dim TempStartElevAtCenter As Double = 0
                    Dim TempEndElevAtCenter As Double = 0
                    Dim TempStartStructName As String = Nothing
                    Dim TempEndStructName As String = Nothing
                    GetPipeInvertInformation(TempPipe, TempStartElevProjected, TempEndElevProjected, TempStartElevAtCenter, TempEndElevAtCenter, TempStartStructName, TempEndStructName)
                    ' For example, a centre-line elevation of 100.000 on a pipe with an inner
                    ' height of 0.600 gives an invert of 99.700.
                    TempStartElevAtCenter -= TempPipe.InnerHeight / 2
                    TempStartElevProjected -= TempPipe.InnerHeight / 2
                    TempEndElevAtCenter -= TempPipe.InnerHeight / 2
                    TempEndElevProjected -= TempPipe.InnerHeight / 2

                    If TempStartStructName = Name Then
                        CheckForMinMaxValues(TempStartElevAtCenter, TempStartElevProjected, MaxInvertProjected, MinInvertProjected, MaxInvertCenter, MinInvertCenter)
                    Else
                        CheckForMinMaxValues(TempEndElevAtCenter, TempEndElevProjected, MaxInvertProjected, MinInvertProjected, MaxInvertCenter, MinInvertCenter)
                    End If
                End If
            Next
            ' Max still below min means no pipe was checked, so both drops are set to zero. A
            ' single pipe makes max equal min and also gives zero.
            If MaxInvertCenter < MinInvertCenter Then
                row.Cells(structureEditStartStructDropCenterDGVTextBoxColumn.Index).Value = 0
                row.Cells(structureEditStartStructDropDGVTextBoxColumn.Index).Value = 0
            Else
                row.Cells(structureEditStartStructDropCenterDGVTextBoxColumn.Index).Value = MaxInvertCenter - MinInvertCenter
                row.Cells(structureEditStartStructDropDGVTextBoxColumn.Index).Value = MaxInvertProjected - MinInvertProjected
            End If
        Next


    End Sub

    ''' <summary>
    ''' Widens the running projected and centre ranges by one pipe end. The centre value comes first
    ''' in the parameter list, and every caller passes the centre invert before the projected
    ''' invert.
    ''' </summary>
    Private Shared Sub CheckForMinMaxValues(pipeInvertCenter As Double, pipeInvertProjected As Double, ByRef maxInvertProjected As Double, ByRef minInvertProjected As Double, ByRef maxInvertCenter As Double, ByRef minInvertCenter As Double)
        If pipeInvertProjected < minInvertProjected Then
            minInvertProjected = pipeInvertProjected
        End If
        If pipeInvertProjected > maxInvertProjected Then
            maxInvertProjected = pipeInvertProjected
        End If
        If pipeInvertCenter < minInvertCenter Then
            minInvertCenter = pipeInvertCenter
        End If
        If pipeInvertCenter > maxInvertCenter Then
            maxInvertCenter = pipeInvertCenter
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the attached-pipe grid for the structure row that just became current, listing each
    ''' connected pipe from the edit table or, when no table row matches, from the drawing.
    ''' </summary>
    Private Sub DataGridViewStructures_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridViewStructures.SelectionChanged
        If DataGridViewStructures.CurrentRow Is Nothing Then
            Exit Sub
        End If
        Dim Name As String
        If IsDBNull(DataGridViewStructures.CurrentRow.Cells(structureEditStartStructnameDGVTextBoxColumn.Index).Value) Then
            Name = ""
        Else
            Name = CType(DataGridViewStructures.CurrentRow.Cells(structureEditStartStructnameDGVTextBoxColumn.Index).Value, String)
        End If
        ' The grid is cleared before any lookup, so an unknown structure or one with no connected
        ' pipes leaves the list empty.
        dgAttachedPipes.Rows.Clear()

        Dim MyStruct As AeccStructures
        If Selectform Is Nothing Then
            MyStruct = PipeEdit.PipeEditTable.CurrentPipeNetwork.Structures
        Else
            MyStruct = Selectform.SelectedPipesNetwork.Structures
        End If


        Dim ConnectedCount As Integer
        ' As in UpdateMaximumStructureDrop, a structure name that cannot be resolved gives zero
        ' connected pipes instead of an exception.
        Try
            ConnectedCount = MyStruct.Item(Name).ConnectedPipesCount
        Catch ex As Exception
            ConnectedCount = 0
        End Try

        Dim Counter As Integer
        Dim CounterTwo As Integer
        Dim MyRowx As PipeEdit.PipeEditTableRow
        Dim TempPipe As AeccPipe
        Dim TempPipeName As String
        Dim FoundInTable As Boolean

        ' Each pipe connected to the structure adds at least one grid row.
        For Counter = 0 To ConnectedCount - 1
            TempPipe = ceStructure.ConnectedPipe(MyStruct.Item(Name), Counter)
            TempPipeName = TempPipe.Name
            FoundInTable = False
            ' There is no early exit here, so every table row with this pipe name and a positive
            ' length adds its own grid row.
            For CounterTwo = 0 To PipeEdit.PipeEditTable.Rows.Count - 1
                MyRowx = CType(PipeEdit.PipeEditTable.Rows(CounterTwo), PipeEdit.PipeEditTableRow)
                If MyRowx.IspipeEditPipeNameNull() = False Then
                    If TempPipeName = MyRowx.pipeEditPipeName And MyRowx.pipeEditPipeLength > 0 Then
                        SetConnectedPipeValuesFromPipeData(MyRowx)
                        FoundInTable = True
                    End If
                End If
            Next
            ' The drawing pipe is used only when no table row matched, so a pipe never appears
            ' from both sources.
            If FoundInTable = False Then
                SetConnectedPipeValuesFromDrawingPipe(TempPipe)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Adds one attached-pipe row from an edit-table row, writing zero or an empty string for null
    ''' fields. Both invert columns for an end are zeroed when that end's projected invert is null,
    ''' even if its centre invert has a value.
    ''' </summary>
    Private Sub SetConnectedPipeValuesFromPipeData(ByVal TempPipe As PipeEdit.PipeEditTableRow)
        Dim RowIndex As Integer = 0
        RowIndex = dgAttachedPipes.Rows.Add
        dgAttachedPipes.Rows(RowIndex).Cells(StructureEditPipeName.Index).Value = TempPipe.pipeEditPipeName
        ' Only the projected invert is tested for null; the centre invert of the same end is read
        ' only when the projected one is present.
        If TempPipe.IspipeEditStartInvertProjectedNull = True Then

            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditFromInvertAtCenter.Index).Value = 0
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditFromInvert.Index).Value = 0
        Else
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditFromInvertAtCenter.Index).Value = TempPipe.pipeEditStartInvert
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditFromInvert.Index).Value = TempPipe.pipeEditStartInvertProjected

        End If
        If TempPipe.IspipeEditEndInvertProjectedNull() = True Then
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditToInvertAtCenter.Index).Value = 0
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditToInvert.Index).Value = 0
        Else
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditToInvertAtCenter.Index).Value = TempPipe.pipeEditEndInvert
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditToInvert.Index).Value = TempPipe.pipeEditEndInvertProjected
        End If
        ' A null length is shown as zero rather than left blank, matching the invert columns.
        If TempPipe.IspipeEditPipeLengthNull() = True Then
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditPipeLength.Index).Value = 0
        Else
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditPipeLength.Index).Value = TempPipe.pipeEditPipeLength
        End If
        dgAttachedPipes.Rows(RowIndex).Cells(StructureEditPipeType.Index).Value = TempPipe.pipeEditPipeShapeType
        dgAttachedPipes.Rows(RowIndex).Cells(StructureEditDiameter.Index).Value = TempPipe.pipeEditPipeDiameterValue
        dgAttachedPipes.Rows(RowIndex).Cells(StructureEditHeight.Index).Value = TempPipe.pipeEditPipeHeightValue
        dgAttachedPipes.Rows(RowIndex).Cells(StructureEditWidth.Index).Value = TempPipe.pipeEditPipeWidthValue

        If TempPipe.IspipeEditStartStructnameNull() = True Then
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditFromStructure.Index).Value = ""
        Else
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditFromStructure.Index).Value = TempPipe.pipeEditStartStructname
        End If
        If TempPipe.IspipeEditEndStructNameNull() = True Then
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditEndStructure.Index).Value = ""
        Else
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditEndStructure.Index).Value = TempPipe.pipeEditEndStructName
        End If
    End Sub

    ''' <summary>
    ''' Adds one attached-pipe row from a drawing pipe. Centre-line and projected elevations from
    ''' GetPipeInvertInformation are turned into inverts by taking off half the inner height, in the
    ''' same way UpdateMaximumStructureDrop does.
    ''' </summary>
    Private Sub SetConnectedPipeValuesFromDrawingPipe(ByVal TempPipe As AeccPipe)
        Dim StartElevProjected As Double = 0
        Dim EndElevProjected As Double = 0
        Dim StartElevAtCenter As Double = 0
        Dim EndElevAtCenter As Double = 0
        Dim StartStructName As String = Nothing
        Dim EndStructName As String = Nothing
        GetPipeInvertInformation(TempPipe, StartElevProjected, EndElevProjected, StartElevAtCenter, EndElevAtCenter, StartStructName, EndStructName)
        Dim RowIndex As Integer = 0
        RowIndex = dgAttachedPipes.Rows.Add
        dgAttachedPipes.Rows(RowIndex).Cells(StructureEditPipeName.Index).Value = TempPipe.Name
        ' The from and to columns follow GetPipeInvertInformation's order, so "from" is the higher
        ' end of the pipe and not always its drawn start.
        dgAttachedPipes.Rows(RowIndex).Cells(StructureEditFromInvert.Index).Value = StartElevProjected - TempPipe.InnerHeight / 2
        dgAttachedPipes.Rows(RowIndex).Cells(StructureEditToInvert.Index).Value = EndElevProjected - TempPipe.InnerHeight / 2
        dgAttachedPipes.Rows(RowIndex).Cells(StructureEditPipeLength.Index).Value = TempPipe.Length3D
        ' The swept shape is written as its numeric enumeration value formatted with "0", so this
        ' column holds a number like the table's shape field.
        dgAttachedPipes.Rows(RowIndex).Cells(StructureEditPipeType.Index).Value = TempPipe.SweptShape.ToString("0")
        dgAttachedPipes.Rows(RowIndex).Cells(StructureEditDiameter.Index).Value = TempPipe.InnerDiameterOrWidth
        If TempPipe.SweptShape = 3 Then
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditHeight.Index).Value = TempPipe.InnerHeight
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditWidth.Index).Value = TempPipe.InnerDiameterOrWidth
        Else
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditHeight.Index).Value = TempPipe.InnerHeight
            dgAttachedPipes.Rows(RowIndex).Cells(StructureEditWidth.Index).Value = TempPipe.InnerDiameterOrWidth
        End If


        ' The structure names stay Nothing for an end without a structure, so those cells are left
        ' with no value.
        dgAttachedPipes.Rows(RowIndex).Cells(StructureEditFromInvertAtCenter.Index).Value = StartElevAtCenter - TempPipe.InnerHeight / 2
        dgAttachedPipes.Rows(RowIndex).Cells(StructureEditToInvertAtCenter.Index).Value = EndElevAtCenter - TempPipe.InnerHeight / 2
        dgAttachedPipes.Rows(RowIndex).Cells(StructureEditFromStructure.Index).Value = StartStructName
        dgAttachedPipes.Rows(RowIndex).Cells(StructureEditEndStructure.Index).Value = EndStructName
    End Sub

    ''' <summary>
    ''' Gives centre-line elevations at both ends of a pipe and, for each end that meets a
    ''' structure, the elevation projected to that structure's inner wall along the pipe slope.
    ''' Outputs are ordered by height: the Start values and name always belong to the higher end and
    ''' the End values to the lower end, whichever way the pipe was drawn.
    ''' </summary>
    Private Shared Sub GetPipeInvertInformation(ByVal TempPipe As AeccPipe, ByRef StartElevProjected As Double, ByRef EndElevProjected As Double, ByRef StartElevAtCenter As Double, ByRef EndElevAtCenter As Double, ByRef StartStructName As String, ByRef EndStructName As String)
        Dim elevDiff As Double = TempPipe.StartPoint.Z - TempPipe.EndPoint.Z
        Dim XYDistance As Double = TempPipe.Length2D

        ' The slope is the rise over horizontal length taken as a positive ratio; for example, a
        ' 1.0 drop over a Length2D of 50 gives 0.02.
        Dim Slope As Double = Math.Abs(elevDiff / XYDistance)
        Dim ReductionHeight As Double
        ' Drawn start higher than drawn end: outputs keep the drawn order. Example: start Z
        ' 101.000, slope 0.02 and a start structure 1.2 wide give a reduction of 0.6 * 0.02 =
        ' 0.012 and a projected start of 100.988.
        If TempPipe.StartPoint.Z > TempPipe.EndPoint.Z Then
            StartElevAtCenter = TempPipe.StartPoint.Z
            EndElevAtCenter = TempPipe.EndPoint.Z
            If (Not TempPipe.StartStructure Is Nothing) Then
                ' At the higher end the wall is downhill from the structure centre, so the
                ' reduction is subtracted; the result is rounded to three decimals.
                ReductionHeight = TempPipe.StartStructure.StructureInnerDiameterOrWidth / 2 * Slope
                StartElevProjected = Math.Round(StartElevAtCenter - ReductionHeight, 3)
                StartStructName = TempPipe.StartStructure.Name
            Else
                StartElevProjected = StartElevAtCenter
            End If
            If (Not TempPipe.EndStructure Is Nothing) Then
                ReductionHeight = TempPipe.EndStructure.StructureInnerDiameterOrWidth / 2 * Slope
                ' At the lower end the wall is uphill from the centre, so the reduction is added.
                ' A structure 1.5 wide at slope 0.02 lifts 100.000 to 100.015.
                EndElevProjected = Math.Round(EndElevAtCenter + ReductionHeight, 3)
                EndStructName = TempPipe.EndStructure.Name
            Else
                EndElevProjected = EndElevAtCenter
            End If
        Else
            ' Drawn end higher or equal: the drawn end becomes the Start output and the drawn
            ' start becomes the End output. Equal elevations give slope zero, so projected values
            ' equal the centre values.
            StartElevAtCenter = TempPipe.EndPoint.Z
            EndElevAtCenter = TempPipe.StartPoint.Z
            ' The drawn start structure sits at the lower end here, so it sets the End projected
            ' value and name with the reduction added.
            If (Not TempPipe.StartStructure Is Nothing) Then
                ReductionHeight = TempPipe.StartStructure.StructureInnerDiameterOrWidth / 2 * Slope
                EndElevProjected = Math.Round(EndElevAtCenter + ReductionHeight, 3)
                EndStructName = TempPipe.StartStructure.Name
            Else
                EndElevProjected = EndElevAtCenter
            End If
            If (Not TempPipe.EndStructure Is Nothing) Then
                ReductionHeight = TempPipe.EndStructure.StructureInnerDiameterOrWidth / 2 * Slope
                StartElevProjected = Math.Round(StartElevAtCenter - ReductionHeight, 3)
                StartStructName = TempPipe.EndStructure.Name
            Else
                StartElevProjected = StartElevAtCenter
            End If
        End If
    End Sub


#End Region


End Class
