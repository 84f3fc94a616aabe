// Host stand-in: Autodesk.AECC.Interop.Land.AeccSurfaceContours, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSurfaceContours
    {
        double Count { get; set; }
        object this[long i] { get; }
        void Add(Autodesk.AutoCAD.Interop.Common.AcadObject[] acObjArray, string name, int arg2, int arg3, int arg4, int arg5);
    }
}
