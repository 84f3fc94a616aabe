// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfileEntityType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccProfileEntityType
    {
        aeccProfileEntityCurveAsymmetricParabola,
        aeccProfileEntityCurveCircular,
        aeccProfileEntityCurveSymmetricParabola,
        aeccProfileEntityTangent,
    }
}
