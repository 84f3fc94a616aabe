// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccStructurePartType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public enum AeccStructurePartType
    {
        aeccPartTypeOutfall,
    }
}
