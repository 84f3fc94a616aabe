// Host stand-in: Autodesk.AECC.Interop.Land.AeccAlignmentEntityType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccAlignmentEntityType
    {
        aeccArc,
        aeccSpiral,
        aeccTangent,
    }
}
