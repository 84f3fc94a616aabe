// Host stand-in: Autodesk.AutoCAD.DatabaseServices.BooleanOperationType, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum BooleanOperationType
    {
        BoolIntersect,
        BoolSubtract,
        BoolUnite,
    }
}
