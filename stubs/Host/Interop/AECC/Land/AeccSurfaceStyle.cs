// Host stand-in: Autodesk.AECC.Interop.Land.AeccSurfaceStyle, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSurfaceStyle
    {
        void Delete();
        object Name { get; set; }
        double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccSurfaceStyle this[int n] { get; }
    }
}
