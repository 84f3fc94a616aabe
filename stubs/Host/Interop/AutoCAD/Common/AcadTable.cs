// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadTable, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadTable
    {
        int Height { get; set; }
        bool RegenerateTableSuppressed { get; set; }
        void SetText(double arg0, int arg1, object arg2);
        void SetTextHeight(int arg0, int arg1);
    }
}
