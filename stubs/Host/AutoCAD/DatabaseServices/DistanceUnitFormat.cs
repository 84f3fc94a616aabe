// Host stand-in: Autodesk.AutoCAD.DatabaseServices.DistanceUnitFormat, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum DistanceUnitFormat
    {
        Decimal,
    }
}
