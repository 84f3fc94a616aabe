// Host stand-in: Autodesk.AECC.Interop.Land.AeccAngleUnitType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccAngleUnitType
    {
        aeccAngleUnitDegree,
        aeccAngleUnitGrad,
        aeccAngleUnitRadian,
    }
}
