// Host stand-in: Autodesk.AutoCAD.DatabaseServices.CellAlignment, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum CellAlignment
    {
        MiddleCenter,
    }
}
