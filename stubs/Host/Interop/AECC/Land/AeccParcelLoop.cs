// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcelLoop, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcelLoop : System.Collections.IEnumerable
    {
        int Count { get; }
        AeccParcelSegmentElement this[object index] { get; }
    }
}
