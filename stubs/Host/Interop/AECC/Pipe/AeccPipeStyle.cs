// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPipeStyle, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPipeStyle
    {
        void Delete();
        string Name { get; set; }
    }
}
