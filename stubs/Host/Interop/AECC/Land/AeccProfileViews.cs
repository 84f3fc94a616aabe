// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfileViews, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfileViews : System.Collections.IEnumerable
    {
        object Count { get; set; }
    }
}
