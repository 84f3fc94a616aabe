// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadPolyline, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadPolyline
    {
        object Coordinates(long ip);
        double Elevation { get; set; }
    }
}
