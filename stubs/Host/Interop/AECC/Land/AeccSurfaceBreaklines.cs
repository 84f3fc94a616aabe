// Host stand-in: Autodesk.AECC.Interop.Land.AeccSurfaceBreaklines, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSurfaceBreaklines
    {
        void AddStandardBreakline(Autodesk.AutoCAD.Interop.Common.AcadEntity[] ae, string arg1);
        double Count { get; set; }
        object this[long i] { get; }
        void Remove(int arg0);
        void AddStandardBreakline(object oEntities, string arg1, double arg2);
    }
}
