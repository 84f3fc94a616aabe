// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccStructureStyles, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccStructureStyles
    {
        double Count { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccStructureStyle this[int i] { get; }
    }
}
