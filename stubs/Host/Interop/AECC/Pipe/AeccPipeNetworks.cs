// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPipeNetworks, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPipeNetworks : System.Collections.IEnumerable
    {
        double Count { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPipeNetwork this[object j] { get; }
    }
}
