// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadTable, part of the CAD host's COM automation; served by
// Autodesk.AutoCAD.DatabaseServices.Table.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadTable : AcadEntity
    {
        double Height { get; set; }
        bool RegenerateTableSuppressed { get; set; }
        void SetText(int row, int column, object text);
        /// <summary>Text height of the rows of some kinds: data rows 1, the title row 2, the header row 4 (added together).</summary>
        void SetTextHeight(int rowTypes, double height);
    }
}
