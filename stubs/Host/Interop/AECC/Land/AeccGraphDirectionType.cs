// Host stand-in: Autodesk.AECC.Interop.Land.AeccGraphDirectionType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccGraphDirectionType
    {
        aeccLeftToRight = 0,
        aeccRightToLeft = 1,
    }
}
