// Host stand-in: Autodesk.AutoCAD.DatabaseServices.Table, part of the CAD host: a table entity of rows and
// columns; each cell holds text or a block (its contents), an alignment, and each row a cell style and text
// height. Saved with the drawing cell by cell, row by row.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Table : Entity
    {
        public Point3d Position { get; set; }
        public ObjectId TableStyle { get; set; }
        /// <summary>
        /// Setting NumRows or NumColumns does not resize the per-row and per-cell lists, unlike the
        /// host, where it changes the table's size; use SetSize.
        /// </summary>
        public int NumRows { get; set; }
        public int NumColumns { get; set; }
        [Persisted] internal List<double> ColumnWidths { get; set; } = new List<double>();
        [Persisted] internal List<double> RowHeights { get; set; } = new List<double>();
        [Persisted] internal List<string> RowStyles { get; set; } = new List<string>();
        [Persisted] internal List<double> RowTextHeights { get; set; } = new List<double>();
        [Persisted] internal List<string> CellTexts { get; set; } = new List<string>();
        [Persisted] internal List<ObjectId> CellBlocks { get; set; } = new List<ObjectId>();
        [Persisted] internal List<int> CellContentCounts { get; set; } = new List<int>();
        [Persisted] internal List<CellAlignment> CellAlignments { get; set; } = new List<CellAlignment>();
        [Persisted] internal List<bool> CellAutoScale { get; set; } = new List<bool>();

        /// <summary>Sets the number of rows and columns; new cells are empty.</summary>
        public void SetSize(int rows, int columns)
        {
            NumRows = rows; NumColumns = columns;
            void Fit<T>(List<T> l, int n, T v) { while (l.Count < n) l.Add(v); if (l.Count > n) l.RemoveRange(n, l.Count - n); }
            Fit(ColumnWidths, columns, 1.0); Fit(RowHeights, rows, 0.25); Fit(RowStyles, rows, "Data"); Fit(RowTextHeights, rows, 0.18);
            int cells = rows * columns;
            Fit(CellTexts, cells, ""); Fit(CellBlocks, cells, ObjectId.Null); Fit(CellContentCounts, cells, 0); Fit(CellAlignments, cells, CellAlignment.TopLeft); Fit(CellAutoScale, cells, false);
        }
        public void SetRowHeight(double height) { for (int i = 0; i < RowHeights.Count; i++) RowHeights[i] = height; }
        public ColumnsCollection Columns => new ColumnsCollection(this);
        public RowsCollection Rows => new RowsCollection(this);
        public CellRange Cells => new CellRange(this);
        /// <summary>Row heights grow to fit their text height and the style's margins.</summary>
        public void GenerateLayout()
        {
            double margin = (TableStyle.IsNull ? null : TableStyle.Target as TableStyle)?.VerticalCellMargin ?? 0.06;
            for (int r = 0; r < NumRows; r++) RowHeights[r] = Math.Max(RowHeights[r], RowTextHeights[r] + 2 * margin);
        }
        public double Width => ColumnWidths.Sum();
        public double Height => RowHeights.Sum();
        protected override IEnumerable<Point3d> Points() { yield return Position; yield return new Point3d(Position.X + Width, Position.Y - Height, Position.Z); }
        /// <summary>
        /// Only the insertion point is transformed, so a rotation or scale leaves the table's
        /// direction and size as they were, while the host applies the whole matrix to the table.
        /// </summary>
        public override void TransformBy(Matrix3d m) { Position = m.Transform(Position); }
        internal int Index(int row, int column)
        {
            if (row < 0 || row >= NumRows || column < 0 || column >= NumColumns) throw new Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidIndex, $"no cell {row},{column} in a {NumRows} x {NumColumns} table");
            return row * NumColumns + column;
        }
    }

    public sealed class ColumnsCollection
    {
        private readonly Table t;
        internal ColumnsCollection(Table table) { t = table; }
        public Column this[int i] => new Column(t, i);
        public int Count => t.NumColumns;
    }

    public sealed class Column
    {
        private readonly Table t; private readonly int i;
        internal Column(Table table, int index) { t = table; i = index; }
        public double Width { get => t.ColumnWidths[i]; set => t.ColumnWidths[i] = value; }
    }

    public sealed class RowsCollection
    {
        private readonly Table t;
        internal RowsCollection(Table table) { t = table; }
        public Row this[int i] => i >= 0 && i < t.NumRows ? new Row(t, i) : throw new Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidIndex, "no row " + i);
        public int Count => t.NumRows;
    }

    public sealed class Row
    {
        private readonly Table t; private readonly int i;
        internal Row(Table table, int index) { t = table; i = index; }
        public string Style { get => t.RowStyles[i]; set => t.RowStyles[i] = value; }
        public double TextHeight { get => t.RowTextHeights[i]; set => t.RowTextHeights[i] = value; }
        public double Height { get => t.RowHeights[i]; set => t.RowHeights[i] = value; }
    }

    public sealed class CellRange
    {
        private readonly Table t;
        internal CellRange(Table table) { t = table; }
        public Cell this[int row, int column] => new Cell(t, t.Index(row, column));
    }

    public sealed class Cell
    {
        private readonly Table t; private readonly int i;
        internal Cell(Table table, int index) { t = table; i = index; }
        public CellContentsCollection Contents => new CellContentsCollection(t, i);
        public CellAlignment Alignment { get => t.CellAlignments[i]; set => t.CellAlignments[i] = value; }
    }

    /// <summary>The contents of a cell: here one text or block per cell.</summary>
    public sealed class CellContentsCollection
    {
        private readonly Table t; private readonly int i;
        internal CellContentsCollection(Table table, int index) { t = table; i = index; }
        public int Count => t.CellContentCounts[i];
        /// <summary>
        /// Add only raises the count, so every index reads and writes the cell's one text and
        /// block, whereas the host gives each added content its own.
        /// </summary>
        public int Add() { t.CellContentCounts[i]++; return t.CellContentCounts[i] - 1; }
        public CellContent this[int index] => index < Count ? new CellContent(t, i) : throw new Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidIndex, "the cell has no content " + index);
    }

    public sealed class CellContent
    {
        private readonly Table t; private readonly int i;
        internal CellContent(Table table, int index) { t = table; i = index; }
        public string TextString { get => t.CellTexts[i]; set => t.CellTexts[i] = value ?? ""; }
        public ObjectId BlockTableRecordId { get => t.CellBlocks[i]; set => t.CellBlocks[i] = value; }
        public bool IsAutoScale { get => t.CellAutoScale[i]; set => t.CellAutoScale[i] = value; }
    }
}
