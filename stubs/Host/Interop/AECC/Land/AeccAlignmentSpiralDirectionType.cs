// Host stand-in: Autodesk.AECC.Interop.Land.AeccAlignmentSpiralDirectionType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccAlignmentSpiralDirectionType
    {
        aeccAlignmentSpiralDirectionRight,
    }
}
