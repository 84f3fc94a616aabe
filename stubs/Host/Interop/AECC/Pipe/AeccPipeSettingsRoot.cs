// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPipeSettingsRoot, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPipeSettingsRoot
    {
        Autodesk.AECC.Interop.Pipe.AeccPartLists PartLists { get; set; }
        object PipeSettings { get; set; }
    }
}
