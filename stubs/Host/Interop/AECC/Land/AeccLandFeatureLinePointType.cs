// Host stand-in: Autodesk.AECC.Interop.Land.AeccLandFeatureLinePointType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccLandFeatureLinePointType
    {
        aeccLandFeatureLinePointAll,
        aeccLandFeatureLinePointElevation,
        aeccLandFeatureLinePointPI,
    }
}
