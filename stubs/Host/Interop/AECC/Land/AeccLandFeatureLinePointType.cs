// Host stand-in: Autodesk.AECC.Interop.Land.AeccLandFeatureLinePointType, part of the civil add-on's COM automation:
// flags, so PI Or Elevation is every point.
using System;

namespace Autodesk.AECC.Interop.Land
{
    [Flags]
    public enum AeccLandFeatureLinePointType
    {
        aeccLandFeatureLinePointPI = 1,
        aeccLandFeatureLinePointElevation = 2,
        aeccLandFeatureLinePointAll = 3,
    }
}
