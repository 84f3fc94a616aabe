// Host stand-in: Autodesk.AECC.Interop.Pipe.IAeccPipeNetworks, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface IAeccPipeNetworks
    {
        Autodesk.AECC.Interop.Pipe.AeccPipeNetwork this[int arg0] { get; }
    }
}
