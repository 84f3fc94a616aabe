// Host stand-in: Autodesk.AECC.Interop.Pipe.IAeccPipe, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface IAeccPipe
    {
        string Handle { get; set; }
        string Name { get; set; }
    }
}
