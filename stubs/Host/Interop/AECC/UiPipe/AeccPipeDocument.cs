// Host stand-in: Autodesk.AECC.Interop.UiPipe.AeccPipeDocument, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.UiPipe
{
    public partial interface AeccPipeDocument
    {
        Autodesk.AECC.Interop.Pipe.AeccPipeNetworks PipeNetworks { get; set; }
    }
}
