// Host stand-in: Autodesk.AECC.Interop.Land.AeccDirectionType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccDirectionType
    {
        aeccDirectionLongName,
        aeccDirectionLongNameSpaced,
        aeccDirectionShortName,
        aeccDirectionShortNameSpaced,
    }
}
