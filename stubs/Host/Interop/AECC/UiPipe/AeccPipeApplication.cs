// Host stand-in: Autodesk.AECC.Interop.UiPipe.AeccPipeApplication, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.UiPipe
{
    public partial interface AeccPipeApplication
    {
        Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument ActiveDocument { get; set; }
    }
}
