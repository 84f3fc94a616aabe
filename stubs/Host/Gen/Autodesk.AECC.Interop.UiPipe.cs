using System;

namespace Autodesk.AECC.Interop.UiPipe
{
    public partial interface AeccPipeApplication
    {
            Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument ActiveDocument { get; set; }
    }
    public partial interface AeccPipeDocument
    {
            Autodesk.AECC.Interop.Pipe.AeccPipeNetworks PipeNetworks { get; set; }
    }
    public partial interface IAeccPipeDocument
    {
        Autodesk.AECC.Interop.Pipe.IAeccPipeDatabase Database { get; set; }
    }
}
