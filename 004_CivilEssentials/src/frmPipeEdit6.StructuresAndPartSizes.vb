' Drives the pipe and structure grids of the pipe-edit form against a Civil 3D pipe network.
' DoPipeEditSettingsVisible switches the grids between center and projected invert columns.
' TabControl1_SelectedIndexChanged either filters the pipe rows and rebuilds each row's size
' drop-down through PipeDiameterCombo, or recomputes every structure's drop with
' UpdateMaximumStructureDrop. Selecting a structure fills dgAttachedPipes, taking each connected
' pipe from PipeEditTable when a row with that name and a positive length exists, and otherwise
' from drawing geometry through GetPipeInvertInformation. Option Compare Text makes every string =
' and <> below case-insensitive, including the name matches and the unit checks.
Option Compare Text

Imports System.Collections.Generic
Imports System.Windows.Forms.DataGridView
Imports CivilEssentials.CivilApplication
Imports Autodesk.AutoCAD
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.Gis.Map
Imports Autodesk.Gis.Map.Constants
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class frmPipeEdit6


    ''' <summary>
    ''' ShowCenter True shows the at-center invert columns and hides the projected ones; False does
    ''' the reverse. Each Visible property is compared before it is assigned, so a column that is
    ''' already in the wanted state is left untouched.
    ''' </summary>
    Private Sub DoPipeEditSettingsVisible(ByVal ShowCenter As Boolean)
        ' The plain start and end invert columns are the center values, as
        ' SetConnectedPipeValuesFromPipeData also treats them, so they follow ShowCenter directly.
        If Me.DataGridViewPipes.Columns(Me.pipeEditStartInvertDataGridViewTextBoxColumn.Index).Visible <> ShowCenter Then Me.DataGridViewPipes.Columns(Me.pipeEditStartInvertDataGridViewTextBoxColumn.Index).Visible = ShowCenter
        If Me.DataGridViewPipes.Columns(Me.pipeEditEndInvertDataGridViewTextBoxColumn.Index).Visible <> ShowCenter Then Me.DataGridViewPipes.Columns(Me.pipeEditEndInvertDataGridViewTextBoxColumn.Index).Visible = ShowCenter

        ' Projected columns take the opposite of ShowCenter, so exactly one of each
        ' center/projected pair is visible.
        If Me.DataGridViewPipes.Columns(Me.EndinvertprojectedDataGridViewTextBoxColumn.Index).Visible = ShowCenter Then Me.DataGridViewPipes.Columns(Me.EndinvertprojectedDataGridViewTextBoxColumn.Index).Visible = Not ShowCenter
        If Me.DataGridViewPipes.Columns(Me.pipeEditStartInvertProjectedDataGridViewTextBoxColumn.Index).Visible = ShowCenter Then Me.DataGridViewPipes.Columns(Me.pipeEditStartInvertProjectedDataGridViewTextBoxColumn.Index).Visible = Not ShowCenter

        ' The drop columns appear only while chkShowDrop is checked; unchecked, both are hidden
        ' whatever ShowCenter says.
        If chkShowDrop.Checked = True Then
            If Me.DataGridViewPipes.Columns(Me.pipeEditEndStructDropDataGridViewTextBoxColumn.Index).Visible = ShowCenter Then Me.DataGridViewPipes.Columns(Me.pipeEditEndStructDropDataGridViewTextBoxColumn.Index).Visible = Not ShowCenter
        Else
            Me.DataGridViewPipes.Columns(Me.pipeEditEndStructDropDataGridViewTextBoxColumn.Index).Visible = False
        End If

        If chkShowDrop.Checked = True Then
            If Me.DataGridViewPipes.Columns(Me.pipeEditEndstructdropcenterDataGridViewTextBoxColumn.Index).Visible <> ShowCenter Then Me.DataGridViewPipes.Columns(Me.pipeEditEndstructdropcenterDataGridViewTextBoxColumn.Index).Visible = ShowCenter
        Else
            Me.DataGridViewPipes.Columns(Me.pipeEditEndstructdropcenterDataGridViewTextBoxColumn.Index).Visible = False
        End If

        ' The structures grid follows the same rule: the projected drop is shown when ShowCenter
        ' is False and the center drop when it is True.
        If Me.DataGridViewStructures.Columns(Me.structureEditStartStructDropDGVTextBoxColumn.Index).Visible = ShowCenter Then Me.DataGridViewStructures.Columns(Me.structureEditStartStructDropDGVTextBoxColumn.Index).Visible = Not ShowCenter
        If Me.DataGridViewStructures.Columns(Me.structureEditStartStructDropCenterDGVTextBoxColumn.Index).Visible <> ShowCenter Then Me.DataGridViewStructures.Columns(Me.structureEditStartStructDropCenterDGVTextBoxColumn.Index).Visible = ShowCenter

        ' In the attached-pipes grid the AtCenter columns follow ShowCenter and the plain From/To
        ' invert columns show the projected values, so they take its opposite.
        If Me.dgAttachedPipes.Columns(Me.StructureEditFromInvertAtCenter.Index).Visible <> ShowCenter Then Me.dgAttachedPipes.Columns(Me.StructureEditFromInvertAtCenter.Index).Visible = ShowCenter
        If Me.dgAttachedPipes.Columns(Me.StructureEditToInvertAtCenter.Index).Visible <> ShowCenter Then Me.dgAttachedPipes.Columns(Me.StructureEditToInvertAtCenter.Index).Visible = ShowCenter
        If Me.dgAttachedPipes.Columns(Me.StructureEditFromInvert.Index).Visible = ShowCenter Then Me.dgAttachedPipes.Columns(Me.StructureEditFromInvert.Index).Visible = Not ShowCenter
        If Me.dgAttachedPipes.Columns(Me.StructureEditToInvert.Index).Visible = ShowCenter Then Me.dgAttachedPipes.Columns(Me.StructureEditToInvert.Index).Visible = Not ShowCenter

    End Sub
    ''' <summary>
    ''' Rebuilds the part-family drop-down of the pipes grid from the network's reference part list.
    ''' Items are cleared first, so repeated calls do not pile up duplicates.
    ''' </summary>
    Private Sub LoadPartFamilies(ByVal MyNetwork As AeccPipeNetwork)
        Dim TempList As AeccPartList
        Dim TempPartFamily As AeccPartFamily

        Dim MyColumn As DataGridViewComboBoxColumn = DataGridViewPipes.Columns(Me.pipeEditPipePartFamilyDropDown.Index)
        MyColumn.Items.Clear()
        TempList = MyNetwork.ReferencePartList

        For z As Integer = 0 To TempList.Count - 1
            TempPartFamily = TempList.Item(z)
            ' Only pipe-domain families are offered, so structure families in the same part list
            ' never appear in a pipe row.
            If TempPartFamily.Domain = AeccPipeNetworkDomain.aeccDomPipe Then
                MyColumn.Items.Add(TempPartFamily.Name)
            End If
        Next
    End Sub
    ''' <summary>
    ''' The handler is left empty. Because a DataError handler is attached, the grid shows no
    ''' default error dialog when a cell value cannot be formatted or parsed, for example a size
    ''' code missing from a combo's list.
    ''' </summary>
    Private Sub DataGridViewPipes_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridViewPipes.DataError
    End Sub

    ''' <summary>
    ''' Opens the bulk raise/lower dialog modally. The Using block disposes it after its return code
    ''' and values have been read.
    ''' </summary>
    Private Sub cmdBulkAdjust_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBulkAdjust.Click

        Using frmPipeEditRaiseNetwork1 As frmPipeEditRaiseNetwork = New frmPipeEditRaiseNetwork

        frmPipeEditRaiseNetwork1.ShowDialog()
        ' Only the exact code "OK" applies the adjustment; any other return code leaves the table
        ' unchanged.
        If frmPipeEditRaiseNetwork1.ReturnCode = "OK" Then
            Me.PipeEdit.PipeEditTable.RaiseOrLowerNetwork(frmPipeEditRaiseNetwork1.AdjustAmount, frmPipeEditRaiseNetwork1.AdjustStructures)
        End If
        End Using
    End Sub

    ''' <summary>
    ''' Runs on every tab switch, so the pipes-grid filter and the structure drop values are
    ''' refreshed each time their tab is shown.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        'if clicking on pipes tab, set filter, else remove filter

        If TabControl1.SelectedIndex = 0 Then
            ' Hides table rows whose pipe length is not positive. The size combos are then
            ' rebound, because a combo's data source depends on the row's part family.
            PipeEditTableBindingSource.Filter = "pipeEditPipeLength > 0"
            Load_All_PipeParts()
        Else
            ' Drops are recomputed before the filter is removed. Any tab index other than 0 or 1
            ' only clears the filter.
            If TabControl1.SelectedIndex = 1 Then UpdateMaximumStructureDrop()
            PipeEditTableBindingSource.RemoveFilter()
        End If


    End Sub
    ''' <summary>
    ''' For each row in the structures grid, writes the spread between the highest and lowest invert
    ''' of its connected pipes, both at center and projected. Example: inverts of 100.50, 100.20 and
    ''' 100.35 at one structure give a drop of 0.30.
    ''' </summary>
    Private Sub UpdateMaximumStructureDrop()

        For Each row As DataGridViewRow In DataGridViewStructures.Rows
            Dim StructureName As String
            ' A DBNull structure name becomes an empty string. The lookup below then fails, and
            ' the row gets zero drops.
            If IsDBNull(row.Cells(Me.structureEditStartStructnameDGVTextBoxColumn.Index).Value) Then
                StructureName = ""
            Else
                StructureName = row.Cells(Me.structureEditStartStructnameDGVTextBoxColumn.Index).Value
            End If

            Dim Structures As AeccStructures
            ' Structures come from the select form's network when that form exists, otherwise from
            ' the table's current network. The same choice is made in
            ' DataGridViewStructures_SelectionChanged.
            If Me.Selectform Is Nothing Then
                Structures = PipeEdit.PipeEditTable.CurrentPipeNetwork.Structures
            Else
                Structures = Me.Selectform.SelectedPipesNetwork.Structures
            End If

            Dim nbrConnectedPipes As Integer
            ' Any failure in the lookup, such as a name the collection does not hold, is treated
            ' as a structure with no connected pipes.
            Try
                nbrConnectedPipes = Structures.Item(StructureName).ConnectedPipesCount
            Catch ex As Exception
                nbrConnectedPipes = 0
            End Try

            ' The maximum starts at the lowest double and the minimum at the highest, so the first
            ' pipe sets both. With no connected pipes, the drops below are set to zero.
            Dim MaximumStructureProjectedInvertDrop As Double = Double.MinValue
            Dim MinimumStructureProjectedInvertDrop As Double = Double.MaxValue

            Dim MaximumStructureCenterInvertDrop As Double = Double.MinValue
            Dim MinimumStructureCenterInvertDrop As Double = Double.MaxValue

            For j As Integer = 0 To nbrConnectedPipes - 1
                Dim TempPipe As AeccPipe = ceStructure.ConnectedPipe(Structures.Item(StructureName), j)
                Dim PipeName As String = TempPipe.Name
                Dim PipeFoundInGrid As Boolean = False

                ' A pipe already in the edit table is measured from the table, so unsaved grid
                ' edits count toward the drop.
                For z As Integer = 0 To PipeEdit.PipeEditTable.Rows.Count - 1
                    Dim TempRow As PipeEdit.PipeEditTableRow = PipeEdit.PipeEditTable.Rows(z)
                    ' AndAlso keeps a null pipe name from being compared. Rows of length zero or
                    ' less are skipped, matching the filter used on the pipes tab.
                    If Not TempRow.IspipeEditPipeNameNull AndAlso (PipeName = TempRow.pipeEditPipeName And TempRow.pipeEditPipeLength > 0) Then
                        ' A pipe whose start structure name differs from this structure is taken
                        ' to meet it at its end.
                        If TempRow.pipeEditStartStructname = StructureName Then
                            'the structure is at the start of the pipe
                            CheckForMinMaxValues(TempRow.pipeEditStartInvert, TempRow.pipeEditStartInvertProjected,
                                        MaximumStructureProjectedInvertDrop, MinimumStructureProjectedInvertDrop, MaximumStructureCenterInvertDrop, MinimumStructureCenterInvertDrop)
                        Else
                            'the structure is at the end of the pipe
                            CheckForMinMaxValues(TempRow.pipeEditEndInvert, TempRow.pipeEditEndInvertProjected,
                                       MaximumStructureProjectedInvertDrop, MinimumStructureProjectedInvertDrop, MaximumStructureCenterInvertDrop, MinimumStructureCenterInvertDrop)
                        End If
                        PipeFoundInGrid = True
                        ' Only the first matching table row is used for each connected pipe.
                        Exit For
                    End If
                Next
                ' A pipe with no usable table row is measured from the drawing instead.
                If PipeFoundInGrid = False Then
                    Dim StartElevProjected As Double = 0
                    Dim EndElevProjected As Double = 0
                    Dim StartElevAtCenter As Double = 0
                    Dim EndElevAtCenter As Double = 0
                    Dim StartStructName As String = Nothing
                    Dim EndStructName As String = Nothing

                    GetPipeInvertInformation(TempPipe, StartElevProjected, EndElevProjected, StartElevAtCenter, EndElevAtCenter, StartStructName, EndStructName)

                    ' Subtracting half the inner height lowers the centerline elevations to the
                    ' inside bottom of the pipe, so they are comparable with the table's invert
                    ' values.
                    StartElevAtCenter = StartElevAtCenter - TempPipe.InnerHeight / 2
                    StartElevProjected = StartElevProjected - TempPipe.InnerHeight / 2
                    EndElevAtCenter = EndElevAtCenter - TempPipe.InnerHeight / 2
                    EndElevProjected = EndElevProjected - TempPipe.InnerHeight / 2
                    If StartStructName = StructureName Then
                        'the structure is at the start of the pipe
                        CheckForMinMaxValues(StartElevAtCenter, StartElevProjected,
                                   MaximumStructureProjectedInvertDrop, MinimumStructureProjectedInvertDrop, MaximumStructureCenterInvertDrop, MinimumStructureCenterInvertDrop)
                    Else
                        'the structure is at the end of the pipe
                        CheckForMinMaxValues(EndElevAtCenter, EndElevProjected,
                                   MaximumStructureProjectedInvertDrop, MinimumStructureProjectedInvertDrop, MaximumStructureCenterInvertDrop, MinimumStructureCenterInvertDrop)
                    End If
                End If
            Next
            ' With no measured pipe, the maximum is still Double.MinValue and the minimum
            ' Double.MaxValue, so zero is written. With a single pipe, the maximum equals the
            ' minimum and the drop is also zero.
            If MaximumStructureCenterInvertDrop < MinimumStructureCenterInvertDrop Then
                row.Cells(Me.structureEditStartStructDropCenterDGVTextBoxColumn.Index).Value = 0
                row.Cells(Me.structureEditStartStructDropDGVTextBoxColumn.Index).Value = 0
            Else
                row.Cells(Me.structureEditStartStructDropCenterDGVTextBoxColumn.Index).Value = MaximumStructureCenterInvertDrop - MinimumStructureCenterInvertDrop
                row.Cells(Me.structureEditStartStructDropDGVTextBoxColumn.Index).Value = MaximumStructureProjectedInvertDrop - MinimumStructureProjectedInvertDrop
            End If
        Next
    End Sub
    ''' <summary>
    ''' Widens the four running extremes by one pipe's center and projected invert. The caller seeds
    ''' them so that the first call sets every one of them.
    ''' </summary>
    Private Shared Sub CheckForMinMaxValues(ByVal pipeInvertCenter As Double, ByVal pipeInvertProjected As Double, _
                     ByRef maxInvertProjected As Double, ByRef minInvertProjected As Double, _
                     ByRef maxInvertCenter As Double, ByRef minInvertCenter As Double)
        If pipeInvertProjected < minInvertProjected Then minInvertProjected = pipeInvertProjected
        If pipeInvertProjected > maxInvertProjected Then maxInvertProjected = pipeInvertProjected
        If pipeInvertCenter < minInvertCenter Then minInvertCenter = pipeInvertCenter
        If pipeInvertCenter > maxInvertCenter Then maxInvertCenter = pipeInvertCenter
    End Sub

    ''' <summary>
    ''' Rebuilds dgAttachedPipes with one row per pipe connected to the selected structure. It exits
    ''' early while the grid has no current row.
    ''' </summary>
    Private Sub DataGridViewStructures_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridViewStructures.SelectionChanged
        If DataGridViewStructures.CurrentRow Is Nothing Then Exit Sub
        'populate the attached pipes bound grid by finding which pipe go into Teh current structure

        Dim StructureName As String
        If IsDBNull(DataGridViewStructures.CurrentRow.Cells(Me.structureEditStartStructnameDGVTextBoxColumn.Index).Value) Then
            StructureName = ""
        Else
            StructureName = DataGridViewStructures.CurrentRow.Cells(Me.structureEditStartStructnameDGVTextBoxColumn.Index).Value
        End If
        ' Rows are cleared before the structure lookup, so a structure with no connected pipes, or
        ' one that cannot be found, leaves the grid empty.
        dgAttachedPipes.Rows.Clear()

        Dim Structures As AeccStructures
        If Me.Selectform Is Nothing Then
            Structures = PipeEdit.PipeEditTable.CurrentPipeNetwork.Structures
        Else
            Structures = Me.Selectform.SelectedPipesNetwork.Structures
        End If

        Dim nbrConnectedPipes As Integer
        Try
            nbrConnectedPipes = Structures.Item(StructureName).ConnectedPipesCount
        Catch ex As Exception
            nbrConnectedPipes = 0
        End Try

        For j As Integer = 0 To nbrConnectedPipes - 1
            Dim TempPipe As AeccPipe = ceStructure.ConnectedPipe(Structures.Item(StructureName), j)
            Dim PipeName As String = TempPipe.Name
            Dim PipeFoundInGrid As Boolean = False

            ' Unlike UpdateMaximumStructureDrop, this loop does not stop at the first match, so
            ' every matching table row adds its own attached-pipe row.
            For z As Integer = 0 To PipeEdit.PipeEditTable.Rows.Count - 1
                Dim TempRow As PipeEdit.PipeEditTableRow = PipeEdit.PipeEditTable.Rows(z)
                If Not TempRow.IspipeEditPipeNameNull AndAlso (PipeName = TempRow.pipeEditPipeName And TempRow.pipeEditPipeLength > 0) Then

                    SetConnectedPipeValuesFromPipeData(TempRow)
                    PipeFoundInGrid = True
                End If
            Next
            ' Only pipes with no matching table row are read from the drawing, so no pipe is
            ' listed from both sources.
            If PipeFoundInGrid = False Then
                'find pipe values and insert values into grid
                SetConnectedPipeValuesFromDrawingPipe(TempPipe)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Appends one attached-pipe row from an edit-table row. Null invert, length and structure-name
    ''' fields become 0 or an empty string, while the shape and size fields are copied as they are.
    ''' </summary>
    Private Sub SetConnectedPipeValuesFromPipeData(ByVal TempPipe As PipeEdit.PipeEditTableRow)

        Dim RowNumber As Integer = Me.dgAttachedPipes.Rows.Add

        dgAttachedPipes.Rows(RowNumber).Cells(StructureEditPipeName.Index).Value = TempPipe.pipeEditPipeName

        ' Nullness of the projected start invert decides both start cells. The center value is
        ' copied only when the projected one is present.
        If TempPipe.IspipeEditStartInvertProjectedNull Then
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditFromInvertAtCenter.Index).Value = 0
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditFromInvert.Index).Value = 0
        Else
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditFromInvertAtCenter.Index).Value = TempPipe.pipeEditStartInvert
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditFromInvert.Index).Value = TempPipe.pipeEditStartInvertProjected
        End If

        If TempPipe.IspipeEditEndInvertProjectedNull Then
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditToInvertAtCenter.Index).Value = 0
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditToInvert.Index).Value = 0
        Else
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditToInvertAtCenter.Index).Value = TempPipe.pipeEditEndInvert
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditToInvert.Index).Value = TempPipe.pipeEditEndInvertProjected
        End If

        ' A null length shows as 0 rather than an empty cell.
        If TempPipe.IspipeEditPipeLengthNull Then
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditPipeLength.Index).Value = 0
        Else
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditPipeLength.Index).Value = TempPipe.pipeEditPipeLength
        End If

        dgAttachedPipes.Rows(RowNumber).Cells(StructureEditPipeType.Index).Value = TempPipe.pipeEditPipeShapeType
        dgAttachedPipes.Rows(RowNumber).Cells(StructureEditDiameter.Index).Value = TempPipe.pipeEditPipeDiameterValue
        dgAttachedPipes.Rows(RowNumber).Cells(StructureEditHeight.Index).Value = TempPipe.pipeEditPipeHeightValue
        dgAttachedPipes.Rows(RowNumber).Cells(StructureEditWidth.Index).Value = TempPipe.pipeEditPipeWidthValue

        ' Null structure names show as empty strings, so the From/To cells never hold DBNull.
        If TempPipe.IspipeEditStartStructnameNull Then
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditFromStructure.Index).Value = ""
        Else
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditFromStructure.Index).Value = TempPipe.pipeEditStartStructname
        End If

        If TempPipe.IspipeEditEndStructNameNull Then
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditEndStructure.Index).Value = ""
        Else
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditEndStructure.Index).Value = TempPipe.pipeEditEndStructName
        End If
    End Sub
    ''' <summary>
    ''' Appends one attached-pipe row computed from the drawing pipe, for pipes that have no
    ''' edit-table row. Every invert is shifted down by half the inner height, like the fallback in
    ''' UpdateMaximumStructureDrop.
    ''' </summary>
    Private Sub SetConnectedPipeValuesFromDrawingPipe(ByVal TempPipe As AeccPipe)
        Dim StartElevProjected As Double = 0
        Dim EndElevProjected As Double = 0
        Dim StartElevAtCenter As Double = 0
        Dim EndElevAtCenter As Double = 0
        Dim StartStructName As String = Nothing
        Dim EndStructName As String = Nothing
        'Need to add row to the grid

        GetPipeInvertInformation(TempPipe, StartElevProjected, EndElevProjected, StartElevAtCenter, EndElevAtCenter, StartStructName, EndStructName)

        Dim RowNumber As Integer = Me.dgAttachedPipes.Rows.Add

        dgAttachedPipes.Rows(RowNumber).Cells(StructureEditPipeName.Index).Value = TempPipe.Name
        ' GetPipeInvertInformation orders its outputs by elevation, so the From columns hold the
        ' higher end of the pipe whichever way the pipe was drawn.
        dgAttachedPipes.Rows(RowNumber).Cells(StructureEditFromInvert.Index).Value = StartElevProjected - TempPipe.InnerHeight / 2
        dgAttachedPipes.Rows(RowNumber).Cells(StructureEditToInvert.Index).Value = EndElevProjected - TempPipe.InnerHeight / 2

        dgAttachedPipes.Rows(RowNumber).Cells(StructureEditPipeLength.Index).Value = TempPipe.Length3D
        ' The swept shape is written as its integer code, the same form as the table's
        ' pipeEditPipeShapeType. Shape 3 is the same code that PipeDiameterCombo uses for
        ' two-dimension sizes.
        dgAttachedPipes.Rows(RowNumber).Cells(StructureEditPipeType.Index).Value = TempPipe.SweptShape.ToString("0")
        dgAttachedPipes.Rows(RowNumber).Cells(StructureEditDiameter.Index).Value = TempPipe.InnerDiameterOrWidth
        If TempPipe.SweptShape = 3 Then
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditHeight.Index).Value = TempPipe.InnerHeight
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditWidth.Index).Value = TempPipe.InnerDiameterOrWidth
        Else
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditHeight.Index).Value = TempPipe.InnerHeight
            dgAttachedPipes.Rows(RowNumber).Cells(StructureEditWidth.Index).Value = TempPipe.InnerDiameterOrWidth
        End If
        dgAttachedPipes.Rows(RowNumber).Cells(StructureEditFromInvertAtCenter.Index).Value = StartElevAtCenter - TempPipe.InnerHeight / 2
        dgAttachedPipes.Rows(RowNumber).Cells(StructureEditToInvertAtCenter.Index).Value = EndElevAtCenter - TempPipe.InnerHeight / 2

        ' A pipe end with no structure leaves its name Nothing, which shows as an empty cell.
        dgAttachedPipes.Rows(RowNumber).Cells(StructureEditFromStructure.Index).Value = StartStructName
        dgAttachedPipes.Rows(RowNumber).Cells(StructureEditEndStructure.Index).Value = EndStructName
    End Sub

    ''' <summary>
    ''' Slope is the absolute centerline drop over the plan length. A projected invert moves the
    ''' center elevation by half the structure's inner diameter or width times that slope: it moves
    ''' down at the higher end and up at the lower end. A zero plan length makes the slope infinite
    ''' or NaN.
    ''' </summary>
    Private Shared Sub GetPipeInvertInformation(ByVal TempPipe As AeccPipe, _
    ByRef StartElevProjected As Double, ByRef EndElevProjected As Double, _
    ByRef StartElevAtCenter As Double, ByRef EndElevAtCenter As Double, _
    ByRef StartStructName As String, ByRef EndStructName As String)
        'This method returns the projector start/end invert information for a civil3d pipe
        'This method is used to set the values for the pipe edit grid as if it was an existing pipe, except that 
        'some values like pipe name can't be entered.
        'In this case, the name is returned to the calling routine so it knows the row is a new pipe

        ' TempPipe.EndPoint.Z are all at the center of pipe.  If the pipe is NOT at the same invert angle as teh pipe, then this value will be wrong.


        Dim drop As Double = TempPipe.StartPoint.Z - TempPipe.EndPoint.Z
        Dim pipeLength As Double = TempPipe.Length2D
        ' Example: start Z 101.0, end Z 100.0, plan length 50 give a slope of 0.02. A 4.0-wide
        ' start structure gives an offset of 0.04, so the start projected invert is 100.96; the
        ' same width at the end gives 100.04.
        Dim slope As Double = Math.Abs(drop / pipeLength)
        Dim offsetProjectedToPipe As Double

        ' The "Start" outputs always describe the higher end. When the end point is higher, or the
        ' two ends are level, the else branch swaps the ends so this still holds. Level ends give
        ' a slope of zero, so projected equals center.
        If TempPipe.StartPoint.Z > TempPipe.EndPoint.Z Then
            'down elevations from left side.
            StartElevAtCenter = TempPipe.StartPoint.Z
            EndElevAtCenter = TempPipe.EndPoint.Z


            'adjust for projected structure
            If TempPipe.StartStructure IsNot Nothing Then
                ' Only a pipe end that has a structure is offset and rounded to three decimals. A
                ' free end keeps its unrounded center elevation, and its structure name stays
                ' Nothing.
                offsetProjectedToPipe = TempPipe.StartStructure.StructureInnerDiameterOrWidth / 2 * slope
                StartElevProjected = StartElevAtCenter - offsetProjectedToPipe
                StartElevProjected = Math.Round(StartElevProjected, 3)
                StartStructName = TempPipe.StartStructure.Name
            Else
                StartElevProjected = StartElevAtCenter
            End If
            'adjust for projected structure
            If TempPipe.EndStructure IsNot Nothing Then
                offsetProjectedToPipe = TempPipe.EndStructure.StructureInnerDiameterOrWidth / 2 * slope
                EndElevProjected = EndElevAtCenter + offsetProjectedToPipe
                EndElevProjected = Math.Round(EndElevProjected, 3)
                EndStructName = TempPipe.EndStructure.Name
            Else
                EndElevProjected = EndElevAtCenter
            End If
        Else
            'down elevations from right side.
            StartElevAtCenter = TempPipe.EndPoint.Z
            ' In this branch the drawing's start structure sits at the lower elevation, so it
            ' feeds the End outputs and is offset upward.
            EndElevAtCenter = TempPipe.StartPoint.Z

            'adjust for projected structure
            If TempPipe.StartStructure IsNot Nothing Then
                ' The offset uses the width of the structure at that end, so the two ends can be
                ' moved by different amounts.
                offsetProjectedToPipe = TempPipe.StartStructure.StructureInnerDiameterOrWidth / 2 * slope
                EndElevProjected = EndElevAtCenter + offsetProjectedToPipe
                EndElevProjected = Math.Round(EndElevProjected, 3)
                EndStructName = TempPipe.StartStructure.Name
            Else
                EndElevProjected = EndElevAtCenter
            End If
            'adjust for projected structure
            If TempPipe.EndStructure IsNot Nothing Then
                offsetProjectedToPipe = TempPipe.EndStructure.StructureInnerDiameterOrWidth / 2 * slope
                StartElevProjected = StartElevAtCenter - offsetProjectedToPipe
                StartElevProjected = Math.Round(StartElevProjected, 3)
                StartStructName = TempPipe.EndStructure.Name
            Else
                StartElevProjected = StartElevAtCenter
            End If
        End If
    End Sub
    ''' <summary>
    ''' Binds row i's size combo to a list built from the size filters of the row's part family. The
    ''' list is built once per family name and cached in DropDownBindings, so later rows of the same
    ''' family share one BindingSource. A blank or DBNull family leaves the combo untouched.
    ''' </summary>
    Private Sub PipeDiameterCombo(ByVal i As Integer)
        Dim partName As String
        Dim currentPart As AeccPartFamily = Nothing
        Dim DBS As DropDownBindingsStructure

        Dim cell As DataGridViewComboBoxCell = CType(DataGridViewPipes.Rows(i).Cells(Me.pipeEditPipeDiameterDropDown.Index), DataGridViewComboBoxCell)


        If DataGridViewPipes.Rows(i).Cells(Me.pipeEditPipePartFamilyDropDown.Index).Value Is DBNull.Value OrElse DataGridViewPipes.Rows(i).Cells(Me.pipeEditPipePartFamilyDropDown.Index).Value = "" Then
        Else
            partName = CStr(DataGridViewPipes.Rows(i).Cells(Me.pipeEditPipePartFamilyDropDown.Index).Value)


            ' A cache miss scans the current network's reference part list for the family. With
            ' duplicate names the last one found wins, and a name that is not found adds nothing
            ' to the cache.
            If Not DropDownBindings.Contains(partName) Then


                Dim DDData As DropDownData = New DropDownData
                Dim row As DropDownData.DropDownStringRow


                If currentPart Is Nothing Then
                    For z As Integer = 0 To PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Count - 1
                        If (PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Item(z).Name = partName) Then
                            currentPart = PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Item(z)
                        End If
                    Next
                Else
                    If currentPart.Name <> partName Then
                        For z As Integer = 0 To PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Count - 1
                            If (PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Item(z).Name = partName) Then
                                currentPart = PipeEdit.PipeEditTable.CurrentPipeNetwork.ReferencePartList.Item(z)
                            End If
                        Next
                    End If
                End If

                If Not currentPart Is Nothing Then
                    Dim FilterListTemp As AeccPartSizeFilters = currentPart.SizeFilters
                    Dim cnt As Integer = FilterListTemp.Count
                    Dim FilterName As String
                    Dim FilterValue As Double
                    Dim FilterValue2 As Double
                    Dim UnitOfMeasure As String
                    Dim SizeFilterTemp As AeccPartSizeFilter
                    Dim PartType As Integer = 0

                    ' Each size filter becomes one drop-down row. The filter name is what the user
                    ' sees, and the DataCode holds the size value, converted to drawing units.
                    For z As Integer = 0 To cnt - 1
                        SizeFilterTemp = FilterListTemp.Item(z)
                        FilterName = SizeFilterTemp.Name
                        ' If part-data contexts 402 and 403 both resolve, the size is treated as
                        ' two-dimensional (PartType 3). Any exception falls back to the single
                        ' value at context 401 (PartType 0). If that value is also missing, the
                        ' exception escapes this method.
                        Try
                            FilterValue = SizeFilterTemp.PartDataRecord.FindByContext(402).Tag
                            FilterValue2 = SizeFilterTemp.PartDataRecord.FindByContext(403).Tag
                            UnitOfMeasure = SizeFilterTemp.PartDataRecord.FindByContext(402).Units
                            PartType = 3
                        Catch ex As Exception
                            FilterValue = SizeFilterTemp.PartDataRecord.FindByContext(401).Tag
                            UnitOfMeasure = SizeFilterTemp.PartDataRecord.FindByContext(401).Units
                            PartType = 0
                        End Try

                        ' Millimetres are divided by 1000 and inches by 12, and any other unit is
                        ' left as read. Example: 600 mm becomes 0.6, and 24 inch becomes 2.
                        If UnitOfMeasure = "mm" Then
                            If PartType = 3 Then
                                FilterValue /= 1000
                                FilterValue2 /= 1000
                            Else
                                FilterValue /= 1000
                            End If
                        End If
                        If UnitOfMeasure = "inch" Then
                            If PartType = 3 Then
                                FilterValue /= 12
                                FilterValue2 /= 12
                            Else
                                FilterValue /= 12
                            End If
                        End If

                        row = CType(DDData.DropDownString.NewRow(), DropDownData.DropDownStringRow)

                        ' A two-dimension code is the 403 value, then "x", then the 402 value.
                        ' Example: 48 inch and 36 inch give "4x3".
                        If PartType = 3 Then
                            row.DataCode = FilterValue2.ToString & "x" & FilterValue.ToString
                        Else
                            row.DataCode = FilterValue.ToString
                        End If
                        row.DisplayValue = FilterName
                        row.PipeShapeCodeType = PartType

                        DDData.DropDownString.Rows.Add(row)
                        ' Any exception from AddSizeDescription is discarded, so one rejected size
                        ' does not stop the rest of the list from loading.
                        Try
                            If PartType = 3 Then
                                PipeEdit.PipeEditTable.AddSizeDescription(FilterName, FilterValue2.ToString & "x" & FilterValue.ToString)
                            Else
                                PipeEdit.PipeEditTable.AddSizeDescription(FilterName, FilterValue.ToString)
                            End If


                        Catch

                        End Try
                    Next

                    ' The BindingSource wraps the DropDownString table of this family's
                    ' DropDownData and is stored with it under the family name. This cache entry
                    ' is what later rows reuse.
                    Dim BS As BindingSource = New BindingSource
                    BS.DataSource = DDData
                    BS.DataMember = "dropdownstring"
                    DBS = New DropDownBindingsStructure
                    DBS.PartName = partName
                    DBS.BS = BS
                    DBS.DDDAta = DDData
                    DropDownBindings.Add(DBS, partName)
                End If
            Else
                DBS = DropDownBindings.Item(partName)
            End If
            ' The combo shows DisplayValue (the filter name) and stores DataCode (the size
            ' string), so a cell value must match one of those codes to be valid.
            cell.DataSource = DBS.BS
            cell.DisplayMember = "DisplayValue"
            cell.ValueMember = "DataCode"
        End If
    End Sub
    ''' <summary>
    ''' Rebinds the size combo of every row currently in the pipes grid. Each row runs through the
    ''' cache check in PipeDiameterCombo.
    ''' </summary>
    Private Sub Load_All_PipeParts()

        For i As Integer = 0 To Me.DataGridViewPipes.RowCount - 1
            PipeDiameterCombo(i)
        Next
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DataGridViewPipes.Refresh()
    End Sub
    ''' <summary>
    ''' For combobox columns, commits the edit as soon as the cell turns dirty, then writes the
    ''' chosen value back as a string and leaves edit mode. Bound data and other handlers therefore
    ''' see the new family or size without the user leaving the cell.
    ''' </summary>
    Private Sub DataGridViewPipes_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewPipes.CurrentCellDirtyStateChanged
        'Detect if a cell is dirty (clicked on, but not committed).  If so and if it's a combobox, we want to edit all cells in the selected row.
        'https://www.codeproject.com/Questions/730069/combobox-in-datagridview
        Dim l As DataGridViewColumn = DataGridViewPipes.Columns(DataGridViewPipes.CurrentCell.ColumnIndex)
        ' Committing right away lets a combo selection take effect without the user leaving the
        ' cell. The combo cell that was just edited is the grid's current cell.
        If TypeOf (l) Is DataGridViewComboBoxColumn And DataGridViewPipes.IsCurrentCellDirty = True Then
            DataGridViewPipes.CommitEdit(DataGridViewDataErrorContexts.Commit)
            ' After the commit, the current cell is still the combo that changed, so its committed
            ' value can be read back here.
            Dim cbs As System.Windows.Forms.DataGridViewComboBoxCell = DataGridViewPipes.CurrentCell
            Dim s As String = cbs.Value.ToString
            If l.Index = Me.pipeEditPipePartFamilyDropDown.Index Then
                ' The row and column written are those of the current cell, so this assignment
                ' stores the same value that cbs.Value sets below.
                DataGridViewPipes.Rows(DataGridViewPipes.CurrentCell.RowIndex).Cells(Me.pipeEditPipePartFamilyDropDown.Index).Value = s
            ElseIf l.Index = Me.pipeEditPipeDiameterDropDown.Index Then
                DataGridViewPipes.Rows(DataGridViewPipes.CurrentCell.RowIndex).Cells(Me.pipeEditPipeDiameterDropDown.Index).Value = s
            End If
            cbs.Value = s 'Gather data to edit all fields in a sigle column
            DataGridViewPipes.EndEdit()
        End If
    End Sub

    ''' <summary>
    ''' Saves the tab settings first, then asks about unsaved changes. Cancel stops here, Yes saves
    ''' the table, and No continues without saving.
    ''' </summary>
    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
        qF_SaveTabSettingsToDictonary()

        If Me.PipeEdit.HasChanges() Then
            Dim result As MsgBoxResult = MsgBox("Save changes to your current network?", MsgBoxStyle.YesNoCancel)
            If result = MsgBoxResult.Cancel Then
                Exit Sub
            ElseIf result = MsgBoxResult.Yes Then
                Me.PipeEdit.PipeEditTable.SaveData()
            End If
        End If
        ' The form is hidden rather than closed, and ReturnCode is set to "CLOSE" for whatever
        ' reads it. The run-selection dialog then opens modally through AutoCAD with the same help
        ' topic.
        ReturnCode = "CLOSE"
        Me.Hide()
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New frmPipeEdit4SelectRun(HelpTopic))
    End Sub

    ''' <summary>
    ''' Remembers the cell under a right-button press for later right-click handling; other buttons
    ''' change nothing.
    ''' </summary>
    Private Sub DataGridViewPipes_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridViewPipes.MouseDown
        If e.Button <> System.Windows.Forms.MouseButtons.Right Then Exit Sub
        Me.e_Button = e.Button
        Dim myHitTestInfo As DataGridView.HitTestInfo
        ' HitTest returns -1 for the row, the column or both when the press lands on headers or
        ' empty grid space, and those values are stored unchanged.
        myHitTestInfo = Me.DataGridViewPipes.HitTest(e.X, e.Y)
        Me.RightClickColumnNumber = myHitTestInfo.ColumnIndex
        Me.RightClickRowNumber = myHitTestInfo.RowIndex
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Holds the row from the last right-button hit test, including -1 when the press missed the
    ''' data rows.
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
    ''' Holds the column from the last right-button hit test, with the same -1 case as the row.
    ''' </summary>
    Private Property RightClickColumnNumber() As Integer
        Get
            Return _RightClickColumnNumber
        End Get
        Set(ByVal value As Integer)
            _RightClickColumnNumber = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored list itself, so callers that change it change the form's list.
    ''' </summary>
    Private Property SelectedCellRows() As List(Of Integer)
        Get
            Return _SelectedCellRows
        End Get
        Set(ByVal value As List(Of Integer))
            _SelectedCellRows = value
        End Set
    End Property

    ''' <summary>
    ''' Like SelectedCellRows, this returns and stores the list instance itself rather than a copy.
    ''' </summary>
    Private Property AllowRightClickColumns() As List(Of Integer)
        Get
            Return _AllowRightClickColumns
        End Get
        Set(ByVal value As List(Of Integer))
            _AllowRightClickColumns = value
        End Set
    End Property

    ''' <summary>
    ''' A plain flag around its backing field; nothing in these methods reads or sets it.
    ''' </summary>
    Private Property MultiSelectActivated() As Boolean
        Get
            Return _MultiSelectActivated
        End Get
        Set(ByVal value As Boolean)
            _MultiSelectActivated = value
        End Set
    End Property

    ''' <summary>
    ''' A plain column index around its backing field, with no range check on set.
    ''' </summary>
    Private Property CurrentColumn() As Integer
        Get
            Return _CurrentColumn
        End Get
        Set(ByVal value As Integer)
            _CurrentColumn = value
        End Set
    End Property

#End Region
End Class
