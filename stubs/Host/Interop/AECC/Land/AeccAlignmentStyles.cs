// Host stand-in: Autodesk.AECC.Interop.Land.AeccAlignmentStyles, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccAlignmentStyles
    {
        double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccAlignmentStyle this[int i] { get; }
    }
}
