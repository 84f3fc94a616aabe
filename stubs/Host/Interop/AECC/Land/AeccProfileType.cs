// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfileType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccProfileType
    {
        aeccExistingGround,
        aeccFinishedGround,
    }
}
