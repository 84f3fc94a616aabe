// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPipeStyles, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPipeStyles
    {
        double Count { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPipeStyle this[int i] { get; }
    }
}
