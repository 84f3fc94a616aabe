// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPartLists, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPartLists
    {
        double Count { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPartList this[object i] { get; }
    }
}
