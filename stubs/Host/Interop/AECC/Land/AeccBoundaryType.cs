// Host stand-in: Autodesk.AECC.Interop.Land.AeccBoundaryType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccBoundaryType
    {
        aeccBoundaryDataClip,
        aeccBoundaryOuter,
    }
}
