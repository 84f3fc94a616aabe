// Host stand-in: the COM automation face of the table entity (AcadTable) and model space's AddTable: the first row is
// the title, the second the header, the rest data.
using System;
using System.Globalization;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Interop.Common;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Table : AcadTable
    {
        double AcadTable.Height
        {
            get => Height;
            set { var h = Height; ComWrite(() => { for (int i = 0; i < RowHeights.Count; i++) RowHeights[i] = h > 0 ? RowHeights[i] * value / h : value / RowHeights.Count; }); }
        }
        bool AcadTable.RegenerateTableSuppressed { get; set; }
        void AcadTable.SetText(int row, int column, object text) => ComWrite(() =>
        {
            int i = Index(row, column);
            CellTexts[i] = Convert.ToString(text, CultureInfo.InvariantCulture) ?? "";
            CellContentCounts[i] = Math.Max(1, CellContentCounts[i]);
        });
        void AcadTable.SetTextHeight(int rowTypes, double height) => ComWrite(() =>
        {
            for (int r = 0; r < NumRows; r++)
                if ((rowTypes & (r == 0 ? 2 : r == 1 ? 4 : 1)) != 0) RowTextHeights[r] = height;
        });
    }

    public partial class BlockTableRecord
    {
        /// <summary>Adds a table of rows x columns at a point, each row and column of the given size.</summary>
        AcadTable AcadModelSpace.AddTable(double[] insertionPoint, long rows, int columns, int rowHeight, int columnWidth)
        {
            var t = new Table { Position = ComPoint(insertionPoint) };
            t.SetSize((int)rows, columns);
            for (int r = 0; r < (int)rows; r++) t.RowHeights[r] = rowHeight;
            for (int c = 0; c < columns; c++) t.ColumnWidths[c] = columnWidth;
            AppendEntity(t);
            return t;
        }
    }
}
