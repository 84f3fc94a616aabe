// Host stand-in: Autodesk.AECC.Interop.Land.AeccBearingQuadrantType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccBearingQuadrantType
    {
        aeccBearingQuadrantNorthEast,
    }
}
