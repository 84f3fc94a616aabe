// Host stand-in: Autodesk.AECC.Interop.Land.AeccCoordinateUnitType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccCoordinateUnitType
    {
        aeccCoordinateUnitCentimeter,
        aeccCoordinateUnitFoot,
        aeccCoordinateUnitInch,
        aeccCoordinateUnitMeter,
        aeccCoordinateUnitYard,
    }
}
