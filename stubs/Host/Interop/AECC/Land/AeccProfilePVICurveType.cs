// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfilePVICurveType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccProfilePVICurveType
    {
        aeccAsymmetric,
        aeccParabola,
        aeccProfileArc,
        aeccProfileTangent,
    }
}
