// Host stand-in: Autodesk.AECC.Interop.Land.AeccAlignmentLabels, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccAlignmentLabels
    {
        double Count { get; set; }
        object this[int i] { get; }
    }
}
