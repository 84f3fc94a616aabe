// Host stand-in: Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.UiPipe
{
    public partial interface IAeccPipeDocument
    {
        Autodesk.AECC.Interop.Pipe.IAeccPipeDatabase Database { get; set; }
    }
}
