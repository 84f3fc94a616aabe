// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPartData, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPartData
    {
    }
}
