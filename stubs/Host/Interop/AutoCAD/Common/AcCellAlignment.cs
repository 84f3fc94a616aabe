// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcCellAlignment, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public enum AcCellAlignment
    {
        acMiddleCenter,
        acTopLeft,
    }
}
