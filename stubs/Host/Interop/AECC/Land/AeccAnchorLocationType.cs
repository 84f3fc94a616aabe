// Host stand-in: Autodesk.AECC.Interop.Land.AeccAnchorLocationType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccAnchorLocationType
    {
        aeccAnchorBottomRight,
        aeccAnchorMiddleCenter,
        aeccAnchorTopRight,
    }
}
