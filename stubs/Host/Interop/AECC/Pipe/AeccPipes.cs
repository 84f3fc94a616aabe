// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPipes, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPipes
    {
        Autodesk.AECC.Interop.Pipe.AeccPipe this[int arg0] { get; }
    }
}
