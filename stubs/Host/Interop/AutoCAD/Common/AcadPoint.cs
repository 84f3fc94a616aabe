// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadPoint, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadPoint
    {
        double Coordinates(int i);
        string Layer { get; set; }
    }
}
