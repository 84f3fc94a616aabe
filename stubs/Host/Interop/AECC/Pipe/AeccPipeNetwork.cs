// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPipeNetwork, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPipeNetwork
    {
        string Name { get; set; }
        object Pipes { get; set; }
        Autodesk.AECC.Interop.Pipe.AeccPartList ReferencePartList { get; set; }
        object Structures { get; set; }
    }
}
