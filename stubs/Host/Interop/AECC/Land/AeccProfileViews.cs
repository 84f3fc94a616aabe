// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfileViews, part of the civil add-on's COM automation: the profile
// views of an alignment (StandIn.ComProfileViews).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfileViews : System.Collections.IEnumerable
    {
        int Count { get; }
    }
}
