/*
 * Maintains the pipe-edit form's grids: it switches between centre-based and wall-projected invert
 * columns, fills the pipe part-family drop-down, and reacts to tab changes by filtering the shared
 * binding source or recomputing structure drops. For a structure, it walks the structure's
 * connected pipes and matches each pipe by name to a PipeEdit.PipeEditTable row with positive
 * length. If no row matches, it derives the values from the drawing pipe through
 * GetPipeInvertInformation instead. The structure collection comes from Selectform's selected
 * network when Selectform is set, otherwise from the edit table's current network. Those invert
 * values feed either the per-structure drop columns or the attached-pipes grid.
 */
using System;
using Autodesk.AECC.Interop.Pipe;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;
using System.Data;
using System.Runtime.CompilerServices;
using CivilEssentials;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;

namespace CivilEssentials
{
    public partial class frmPipeEdit6 : global::System.Windows.Forms.Form
    {

        /// <summary>
        /// ShowCenter true shows the centre-based columns (pipe start/end invert, pipe and
        /// structure drop-at-centre, attached-pipe invert-at-centre) and hides their projected
        /// counterparts; false swaps them. Each Visible setter runs only when the current state
        /// differs from the target.
        /// </summary>
        private void DoPipeEditSettingsVisible(bool ShowCenter)
        {
            if (DataGridViewPipes.Columns[pipeEditStartInvertDataGridViewTextBoxColumn.Index].Visible != ShowCenter)
            {
                DataGridViewPipes.Columns[pipeEditStartInvertDataGridViewTextBoxColumn.Index].Visible = ShowCenter;
            }

            if (DataGridViewPipes.Columns[pipeEditEndInvertDataGridViewTextBoxColumn.Index].Visible != ShowCenter)
            {
                DataGridViewPipes.Columns[pipeEditEndInvertDataGridViewTextBoxColumn.Index].Visible = ShowCenter;
            }

            if (DataGridViewPipes.Columns[EndinvertprojectedDataGridViewTextBoxColumn.Index].Visible == ShowCenter)
            {
                DataGridViewPipes.Columns[EndinvertprojectedDataGridViewTextBoxColumn.Index].Visible = !ShowCenter;
            }

            if (DataGridViewPipes.Columns[pipeEditStartInvertProjectedDataGridViewTextBoxColumn.Index].Visible == ShowCenter)
            {
                DataGridViewPipes.Columns[pipeEditStartInvertProjectedDataGridViewTextBoxColumn.Index].Visible = !ShowCenter;
            }

            // The two pipe-grid drop columns also depend on chkShowDrop: when it is unchecked both
            // are hidden whatever ShowCenter is. The structure-grid drop columns below ignore
            // chkShowDrop.
            if (chkShowDrop.Checked)
            {

                if (DataGridViewPipes.Columns[pipeEditEndStructDropDataGridViewTextBoxColumn.Index].Visible == ShowCenter)
                {
                    DataGridViewPipes.Columns[pipeEditEndStructDropDataGridViewTextBoxColumn.Index].Visible = !ShowCenter;
                }
            }
            else
            {
                DataGridViewPipes.Columns[pipeEditEndStructDropDataGridViewTextBoxColumn.Index].Visible = false;
            }

            if (chkShowDrop.Checked)
            {

                if (DataGridViewPipes.Columns[pipeEditEndstructdropcenterDataGridViewTextBoxColumn.Index].Visible != ShowCenter)
                {
                    DataGridViewPipes.Columns[pipeEditEndstructdropcenterDataGridViewTextBoxColumn.Index].Visible = ShowCenter;
                }
            }
            else
            {
                DataGridViewPipes.Columns[pipeEditEndstructdropcenterDataGridViewTextBoxColumn.Index].Visible = false;
            }

            if (DataGridViewStructures.Columns[structureEditStartStructDropDGVTextBoxColumn.Index].Visible == ShowCenter)
            {
                DataGridViewStructures.Columns[structureEditStartStructDropDGVTextBoxColumn.Index].Visible = !ShowCenter;
            }

            if (DataGridViewStructures.Columns[structureEditStartStructDropCenterDGVTextBoxColumn.Index].Visible != ShowCenter)
            {
                DataGridViewStructures.Columns[structureEditStartStructDropCenterDGVTextBoxColumn.Index].Visible = ShowCenter;
            }


            if (dgAttachedPipes.Columns[StructureEditFromInvertAtCenter.Index].Visible != ShowCenter)
            {
                dgAttachedPipes.Columns[StructureEditFromInvertAtCenter.Index].Visible = ShowCenter;
            }

            if (dgAttachedPipes.Columns[StructureEditToInvertAtCenter.Index].Visible != ShowCenter)
            {
                dgAttachedPipes.Columns[StructureEditToInvertAtCenter.Index].Visible = ShowCenter;
            }

            if (dgAttachedPipes.Columns[StructureEditFromInvert.Index].Visible == ShowCenter)
            {
                dgAttachedPipes.Columns[StructureEditFromInvert.Index].Visible = !ShowCenter;
            }

            if (dgAttachedPipes.Columns[StructureEditToInvert.Index].Visible == ShowCenter)
            {
                dgAttachedPipes.Columns[StructureEditToInvert.Index].Visible = !ShowCenter;
            }
        }

        /// <summary>
        /// Rebuilds the part-family combo column's item list from the network's reference part
        /// list, adding only families in the pipe domain, so structure families never appear as
        /// choices.
        /// </summary>
        private void LoadPartFamilies(AeccPipeNetwork MyNetwork)
        {
            AeccPartList TempPartsList;
            AeccPartFamily TempPartFamily;
            DataGridViewComboBoxColumn Temp1;
            int I;
            // The cast requires the part-family column to be a DataGridViewComboBoxColumn; any
            // other column type throws InvalidCastException here.
            Temp1 = (DataGridViewComboBoxColumn)DataGridViewPipes.Columns[pipeEditPipePartFamilyDropDown.Index];
            Temp1.Items.Clear();
            // Load part families
            TempPartsList = MyNetwork.ReferencePartList;
            // With an empty part list loopTo is -1 and the loop adds nothing, leaving the combo
            // list empty after the Clear above.
            var loopTo = checked(TempPartsList.Count - 1);
            for (I = 0; I <= loopTo; I++)
            {
                TempPartFamily = TempPartsList.Item(I);
                if (TempPartFamily.Domain == AeccPipeNetworkDomain.aeccDomPipe)
                {
                    Temp1.Items.Add(TempPartFamily.Name);
                }
            }
        }

        /// <summary>
        /// Handling DataError, even with an empty body, stops DataGridView from showing its default
        /// error dialog when a cell value cannot be converted or committed.
        /// </summary>
        private void DataGridViewPipes_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
        }

        /// <summary>
        /// Opens the raise/lower dialog modally and applies the adjustment only when ReturnCode is
        /// exactly "OK" (case-sensitive comparison); any other code leaves the network untouched.
        /// </summary>
        private void cmdBulkAdjust_Click(object sender, EventArgs e)
        {
            var form = new frmPipeEditRaiseNetwork();
            form.ShowDialog();
            if (Operators.CompareString(form.ReturnCode, "OK", false) == 0)
            {
                double AdjustAmount = form.AdjustAmount;
                bool AdjustStructures = form.AdjustStructures;
                PipeEdit.PipeEditTable.RaiseOrLowerNetwork(AdjustAmount, AdjustStructures);
            }
        }

        /// <summary>
        /// Tab 0 restricts the shared binding source to rows with positive pipeEditPipeLength
        /// before reloading pipe parts. Tab 1 recomputes structure drops and then removes the
        /// filter; the recompute reads PipeEdit.PipeEditTable.Rows directly, so the filter state
        /// does not affect it. Every other tab just removes the filter.
        /// </summary>
        private void TabControl1_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (TabControl1.SelectedIndex == 0)
            {
                PipeEditTableBindingSource.Filter = "pipeEditPipeLength > 0";
                Load_All_PipeParts();
            }
            else if (TabControl1.SelectedIndex == 1)
            {
                UpdateMaximumStructureDrop();
                PipeEditTableBindingSource.RemoveFilter();
            }
            else
            {
                PipeEditTableBindingSource.RemoveFilter();
            }
        }

        /// <summary>
        /// For every structure row, collects the invert of each connected pipe at that structure
        /// and writes the spread (max minus min) of the centre values and of the projected values
        /// into the two drop cells. Example: connected inverts 100.0, 99.5 and 98.8 give a drop of
        /// 1.2.
        /// </summary>
        private void UpdateMaximumStructureDrop()
        {
            foreach (DataGridViewRow TempRow in DataGridViewStructures.Rows)
            {
                string TempStructureName;
                // A DBNull name becomes an empty string, which is then looked up like any other
                // name.
                if (Information.IsDBNull(RuntimeHelpers.GetObjectValue(TempRow.Cells[structureEditStartStructnameDGVTextBoxColumn.Index].Value)))
                {
                    TempStructureName = "";
                }
                else
                {
                    TempStructureName = Conversions.ToString(TempRow.Cells[structureEditStartStructnameDGVTextBoxColumn.Index].Value);
                }

                AeccStructures tempStructures;
                // Selectform decides which network's structures are searched, so the same name
                // resolves against the selection form's network whenever that form exists.
                if (Selectform == null)
                {
                    tempStructures = PipeEdit.PipeEditTable.CurrentPipeNetwork.Structures;
                }
                else
                {
                    tempStructures = Selectform.SelectedPipesNetwork.Structures;
                }

                object ConnectedPipesCount;
                try
                {
                    // If the name lookup or property read throws, the count falls back to 0, so
                    // the pipe loop below is skipped for this row.
                    ConnectedPipesCount = tempStructures.Item(TempStructureName).ConnectedPipesCount;
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    var TempError = ex;
                    ConnectedPipesCount = 0;
                    ProjectData.ClearProjectError();

                }

                // Sentinels start inverted so the first CheckForMinMaxValues call sets both min
                // and max. With no connected pipes they are never replaced, and MinValue -
                // MaxValue gives negative infinity in the drop cells.
                double UprojectedMax = double.MinValue;
                double UprojectedMin = double.MaxValue;
                double UMax = double.MinValue;
                double UMin = double.MaxValue;
                // ConnectedPipesCount is an object, so it is converted to int before the checked
                // subtraction; a count of 0 makes loopTo -1.
                var loopTo = checked(Conversions.ToInteger(ConnectedPipesCount) - 1);
                int I, Q;
                for (I = 0; I <= loopTo; I++)
                {
                    AeccPipe TempPipe = ceStructure.ConnectedPipe(tempStructures.Item(TempStructureName), I);
                    string TempPipeName = TempPipe.Name;
                    bool Found = false;
                    // Linear scan of the edit table: the first row whose name is non-null, equals
                    // the pipe's name and has positive length supplies the inverts, and the break
                    // stops at that first match.
                    for (Q = 0; Q <= PipeEdit.PipeEditTable.Rows.Count - 1; Q++)
                    {
                        PipeEdit.PipeEditTableRow TempEditRow = (PipeEdit.PipeEditTableRow)PipeEdit.PipeEditTable.Rows[Q];
                        if (TempEditRow.IspipeEditPipeNameNull() == false && Operators.CompareString(TempPipeName, TempEditRow.pipeEditPipeName, false) == 0 & TempEditRow.pipeEditPipeLength > 0.0d)
                        {
                            // When the row's start structure is this structure the start inverts
                            // are used; in every other case the end inverts are used.
                            if (Operators.CompareString(TempEditRow.pipeEditStartStructname, TempStructureName, false) == 0)
                            {
                                // Looking at start structure values
                                CheckForMinMaxValues(TempEditRow.pipeEditStartInvert, TempEditRow.pipeEditStartInvertProjected, ref UprojectedMax, ref UprojectedMin, ref UMax, ref UMin);
                            }
                            else
                            {
                                CheckForMinMaxValues(TempEditRow.pipeEditEndInvert, TempEditRow.pipeEditEndInvertProjected, ref UprojectedMax, ref UprojectedMin, ref UMax, ref UMin);
                            }
                            Found = true;
                            break;
                        }
                    }

                    // do stuff with the pipe
                    if (Found == false)
                    {
                        // No edit-table row matched, so the inverts come from the drawing pipe
                        // itself.
                        double PipeStartUnPro = 0.0d;
                        double PipeEndUnPro = 0.0d;
                        double PipeStart = 0.0d;
                        double PipeEnd = 0.0d;
                        string StartStructName = null;
                        string EndStructName = null;
                        GetPipeInvertInformation(TempPipe, ref PipeStartUnPro, ref PipeEndUnPro, ref PipeStart, ref PipeEnd, ref StartStructName, ref EndStructName);
                        // The elevations from GetPipeInvertInformation are lowered by half the
                        // inner height. Example: 101.0 with InnerHeight 0.6 becomes 100.7.
                        PipeStart = PipeStart - TempPipe.InnerHeight / 2.0d;
                        PipeStartUnPro = PipeStartUnPro - TempPipe.InnerHeight / 2.0d;
                        PipeEnd = PipeEnd - TempPipe.InnerHeight / 2.0d;
                        PipeEndUnPro = PipeEndUnPro - TempPipe.InnerHeight / 2.0d;

                        // GetPipeInvertInformation names the higher end's structure as
                        // StartStructName, so this comparison picks the higher-end values when
                        // this structure sits there.
                        if (Operators.CompareString(StartStructName, TempStructureName, false) == 0)
                        {
                            // Looking at start structure values
                            CheckForMinMaxValues(PipeStart, PipeStartUnPro, ref UprojectedMax, ref UprojectedMin, ref UMax, ref UMin);
                        }
                        else
                        {
                            CheckForMinMaxValues(PipeEnd, PipeEndUnPro, ref UprojectedMax, ref UprojectedMin, ref UMax, ref UMin);
                        }
                    }
                }

                // The centre spread goes to the drop-at-centre column and the projected spread to
                // the plain drop column, matching the columns DoPipeEditSettingsVisible toggles.
                TempRow.Cells[structureEditStartStructDropCenterDGVTextBoxColumn.Index].Value = UMax - UMin;
                TempRow.Cells[structureEditStartStructDropDGVTextBoxColumn.Index].Value = UprojectedMax - UprojectedMin;
            }

        }

        /// <summary>
        /// Widens two running ranges with one pipe's values. Note the parameter order: the centre
        /// value comes first among the inputs, while the ref outputs list the projected max/min
        /// before the centre max/min. Callers must pass the ref values in that same order. Each
        /// test is independent, so one value can update both min and max.
        /// </summary>
        private static void CheckForMinMaxValues(double pipeInvertCenter, double pipeInvertProjected, ref double maxInvertProjected, ref double minInvertProjected, ref double maxInvertCenter, ref double minInvertCenter)
        {
            if (pipeInvertProjected < minInvertProjected)
            {
                minInvertProjected = pipeInvertProjected;
            }

            if (pipeInvertProjected > maxInvertProjected)
            {
                maxInvertProjected = pipeInvertProjected;
            }

            if (pipeInvertCenter < minInvertCenter)
            {
                minInvertCenter = pipeInvertCenter;
            }

            if (pipeInvertCenter > maxInvertCenter)
            {
                maxInvertCenter = pipeInvertCenter;
            }
        }

        /// <summary>
        /// Rebuilds dgAttachedPipes for the current structure row. When CurrentRow is null nothing
        /// runs and the grid keeps its previous rows.
        /// </summary>
        private void DataGridViewStructures_SelectionChanged(object sender, EventArgs e)
        {
            if (DataGridViewStructures.CurrentRow != null)
            {
                string TempStructureName;
                if (Information.IsDBNull(RuntimeHelpers.GetObjectValue(DataGridViewStructures.CurrentRow.Cells[structureEditStartStructnameDGVTextBoxColumn.Index].Value)))
                {
                    TempStructureName = "";
                }
                else
                {
                    TempStructureName = Conversions.ToString(DataGridViewStructures.CurrentRow.Cells[structureEditStartStructnameDGVTextBoxColumn.Index].Value);
                }

                // The grid is cleared before any pipe is added, so rows never accumulate across
                // selections.
                dgAttachedPipes.Rows.Clear();

                AeccStructures tempStructures;
                if (Selectform == null)
                {
                    tempStructures = PipeEdit.PipeEditTable.CurrentPipeNetwork.Structures;
                }
                else
                {
                    tempStructures = Selectform.SelectedPipesNetwork.Structures;
                }

                // Same fallback as in UpdateMaximumStructureDrop: a failing lookup yields a count
                // of 0 and an empty grid.
                object ConnectedPipesCount;
                try
                {
                    ConnectedPipesCount = tempStructures.Item(TempStructureName).ConnectedPipesCount;
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    var TempError = ex;
                    ConnectedPipesCount = 0;
                    ProjectData.ClearProjectError();

                }

                var loopTo = checked(Conversions.ToInteger(ConnectedPipesCount) - 1);
                int I, Q;
                for (I = 0; I <= loopTo; I++)
                {
                    AeccPipe TempPipe = ceStructure.ConnectedPipe(tempStructures.Item(TempStructureName), I);
                    string TempPipeName = TempPipe.Name;
                    bool Found = false;
                    // This scan has no break, so every edit-table row that matches the pipe by
                    // name with positive length adds its own grid row.
                    for (Q = 0; Q <= PipeEdit.PipeEditTable.Rows.Count - 1; Q++)
                    {
                        PipeEdit.PipeEditTableRow TempEditRow = (PipeEdit.PipeEditTableRow)PipeEdit.PipeEditTable.Rows[Q];

                        if (TempEditRow.IspipeEditPipeNameNull() == false && Operators.CompareString(TempPipeName, TempEditRow.pipeEditPipeName, false) == 0 & TempEditRow.pipeEditPipeLength > 0.0d)
                        {
                            SetConnectedPipeValuesFromPipeData(TempEditRow);
                            Found = true;
                        }
                    }

                    // Only pipes with no matching edit-table row are read from the drawing.
                    if (Found == false)
                    {
                        SetConnectedPipeValuesFromDrawingPipe(TempPipe);
                    }
                }
            }
        }

        /// <summary>
        /// Copies one edit-table row into a new attached-pipes row. Nullable fields are replaced by
        /// 0 or an empty string; the shape, diameter, height and width fields are copied without
        /// null checks.
        /// </summary>
        private void SetConnectedPipeValuesFromPipeData( PipeEdit.PipeEditTableRow TempPipe)
        {

            int RowID = dgAttachedPipes.Rows.Add();
            dgAttachedPipes.Rows[RowID].Cells[StructureEditPipeName.Index].Value = TempPipe.pipeEditPipeName;
            // The centre cell is filled under the projected field's null test, so a null projected
            // start invert zeroes both the centre and projected start cells.
            if (TempPipe.IspipeEditStartInvertProjectedNull())
            {
                dgAttachedPipes.Rows[RowID].Cells[StructureEditFromInvertAtCenter.Index].Value = 0;
                dgAttachedPipes.Rows[RowID].Cells[StructureEditFromInvert.Index].Value = 0;
            }
            else
            {
                dgAttachedPipes.Rows[RowID].Cells[StructureEditFromInvertAtCenter.Index].Value = TempPipe.pipeEditStartInvert;
                dgAttachedPipes.Rows[RowID].Cells[StructureEditFromInvert.Index].Value = TempPipe.pipeEditStartInvertProjected;
            }

            if (TempPipe.IspipeEditEndInvertProjectedNull())
            {
                dgAttachedPipes.Rows[RowID].Cells[StructureEditToInvertAtCenter.Index].Value = 0;
                dgAttachedPipes.Rows[RowID].Cells[StructureEditToInvert.Index].Value = 0;
            }
            else
            {
                dgAttachedPipes.Rows[RowID].Cells[StructureEditToInvertAtCenter.Index].Value = TempPipe.pipeEditEndInvert;
                dgAttachedPipes.Rows[RowID].Cells[StructureEditToInvert.Index].Value = TempPipe.pipeEditEndInvertProjected;
            }

            if (TempPipe.IspipeEditPipeLengthNull())
            {
                dgAttachedPipes.Rows[RowID].Cells[StructureEditPipeLength.Index].Value = 0;
            }
            else
            {
                dgAttachedPipes.Rows[RowID].Cells[StructureEditPipeLength.Index].Value = TempPipe.pipeEditPipeLength;
            }

            dgAttachedPipes.Rows[RowID].Cells[StructureEditPipeType.Index].Value = TempPipe.pipeEditPipeShapeType;
            dgAttachedPipes.Rows[RowID].Cells[StructureEditDiameter.Index].Value = TempPipe.pipeEditPipeDiameterValue;
            dgAttachedPipes.Rows[RowID].Cells[StructureEditHeight.Index].Value = TempPipe.pipeEditPipeHeightValue;
            dgAttachedPipes.Rows[RowID].Cells[StructureEditWidth.Index].Value = TempPipe.pipeEditPipeWidthValue;
            if (TempPipe.IspipeEditStartStructnameNull())
            {
                dgAttachedPipes.Rows[RowID].Cells[StructureEditFromStructure.Index].Value = "";
            }
            else
            {
                dgAttachedPipes.Rows[RowID].Cells[StructureEditFromStructure.Index].Value = TempPipe.pipeEditStartStructname;
            }

            if (TempPipe.IspipeEditEndStructNameNull())
            {
                dgAttachedPipes.Rows[RowID].Cells[StructureEditEndStructure.Index].Value = "";
            }
            else
            {
                dgAttachedPipes.Rows[RowID].Cells[StructureEditEndStructure.Index].Value = TempPipe.pipeEditEndStructName;
            }

        }

        /// <summary>
        /// Builds an attached-pipes row from the drawing pipe. All four invert cells are elevations
        /// from GetPipeInvertInformation lowered by half the inner height. The structure-name cells
        /// stay null for an end with no structure.
        /// </summary>
        private void SetConnectedPipeValuesFromDrawingPipe(AeccPipe TempPipe)
        {
            double PipeStartUnPro = 0.0d;
            double PipeEndUnPro = 0.0d;
            double PipeStart = 0.0d;
            double PipeEnd = 0.0d;
            string StartStructName = null;
            string EndStructName = null;
            GetPipeInvertInformation(TempPipe, ref PipeStartUnPro, ref PipeEndUnPro, ref PipeStart, ref PipeEnd, ref StartStructName, ref EndStructName);

            int RowID = dgAttachedPipes.Rows.Add();
            dgAttachedPipes.Rows[RowID].Cells[StructureEditPipeName.Index].Value = TempPipe.Name;
            dgAttachedPipes.Rows[RowID].Cells[StructureEditFromInvert.Index].Value = PipeStartUnPro - TempPipe.InnerHeight / 2.0d;
            dgAttachedPipes.Rows[RowID].Cells[StructureEditToInvert.Index].Value = PipeEndUnPro - TempPipe.InnerHeight / 2.0d;
            dgAttachedPipes.Rows[RowID].Cells[StructureEditPipeLength.Index].Value = TempPipe.Length3D;
            // SweptShape is written as its number formatted with "0", giving a whole-number
            // string.
            dgAttachedPipes.Rows[RowID].Cells[StructureEditPipeType.Index].Value = TempPipe.SweptShape.ToString("0");
            dgAttachedPipes.Rows[RowID].Cells[StructureEditDiameter.Index].Value = TempPipe.InnerDiameterOrWidth;


            if (TempPipe.SweptShape == 3)
            {
                dgAttachedPipes.Rows[RowID].Cells[StructureEditHeight.Index].Value = TempPipe.InnerHeight;
                dgAttachedPipes.Rows[RowID].Cells[StructureEditWidth.Index].Value = TempPipe.InnerDiameterOrWidth;
            }
            else
            {
                dgAttachedPipes.Rows[RowID].Cells[StructureEditHeight.Index].Value = TempPipe.InnerHeight;
                dgAttachedPipes.Rows[RowID].Cells[StructureEditWidth.Index].Value = TempPipe.InnerDiameterOrWidth;
            }

            dgAttachedPipes.Rows[RowID].Cells[StructureEditFromInvertAtCenter.Index].Value = PipeStart - TempPipe.InnerHeight / 2.0d;
            dgAttachedPipes.Rows[RowID].Cells[StructureEditToInvertAtCenter.Index].Value = PipeEnd - TempPipe.InnerHeight / 2.0d;
            dgAttachedPipes.Rows[RowID].Cells[StructureEditFromStructure.Index].Value = StartStructName;
            dgAttachedPipes.Rows[RowID].Cells[StructureEditEndStructure.Index].Value = EndStructName;

        }

        /// <summary>
        /// Orders the pipe ends so the Start outputs describe the higher end. Each projected
        /// elevation moves the centre elevation by half the connected structure's inner width times
        /// the slope: down at the higher end and up at the lower end. The result is rounded to
        /// three decimals. An end with no structure gets its centre value, and its name is left as
        /// passed in.
        /// </summary>
        private static void GetPipeInvertInformation(AeccPipe TempPipe, ref double StartElevProjected, ref double EndElevProjected, ref double StartElevAtCenter, ref double EndElevAtCenter, ref string StartStructName, ref string EndStructName)
        {
            double Dz = TempPipe.StartPoint.Z - TempPipe.EndPoint.Z;
            double L2d = TempPipe.Length2D;
            // pipe slope
            double S = Math.Abs(Dz / L2d);

            double D;
            // Equal Z values fall into the else branch, where S is 0 and each projected value
            // equals its centre value.
            if (TempPipe.StartPoint.Z > TempPipe.EndPoint.Z)
            {
                // going forward
                StartElevAtCenter = TempPipe.StartPoint.Z;
                EndElevAtCenter = TempPipe.EndPoint.Z;
                if (TempPipe.StartStructure != null)
                {
                    // find pipe offset
                    D = TempPipe.StartStructure.StructureInnerDiameterOrWidth / 2.0d * S;
                    // Example: upper structure inner width 1.2 with S = 0.02 gives D = 0.012, so
                    // 101.0 becomes 100.988.
                    StartElevProjected = Math.Round(StartElevAtCenter - D, 3);
                    StartStructName = TempPipe.StartStructure.Name;
                }
                else
                {
                    StartElevProjected = StartElevAtCenter;
                }

                if (TempPipe.EndStructure != null)
                {
                    // find pipe offset
                    D = TempPipe.EndStructure.StructureInnerDiameterOrWidth / 2.0d * S;
                    // Example: lower structure inner width 1.5 with S = 0.02 gives D = 0.015, so
                    // 100.0 becomes 100.015.
                    EndElevProjected = Math.Round(EndElevAtCenter + D, 3);
                    EndStructName = TempPipe.EndStructure.Name;
                }
                else
                {
                    EndElevProjected = EndElevAtCenter;
                }
            }
            else
            {
                // going backwards
                StartElevAtCenter = TempPipe.EndPoint.Z;
                EndElevAtCenter = TempPipe.StartPoint.Z;
                if (TempPipe.StartStructure != null)
                {
                    // find pipe offset
                    D = TempPipe.StartStructure.StructureInnerDiameterOrWidth / 2.0d * S;
                    EndElevProjected = Math.Round(EndElevAtCenter + D, 3);
                    EndStructName = TempPipe.StartStructure.Name;
                }
                else
                {
                    EndElevProjected = EndElevAtCenter;
                }

                if (TempPipe.EndStructure != null)
                {
                    // find pipe offset
                    D = TempPipe.EndStructure.StructureInnerDiameterOrWidth / 2.0d * S;
                    StartElevProjected = Math.Round(StartElevAtCenter - D, 3);
                    StartStructName = TempPipe.EndStructure.Name;
                }
                else
                {
                    StartElevProjected = StartElevAtCenter;
                }
            }
        }

    }
}
