// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcelSegment, part of the civil add-on's COM automation: a
// parcel segment, the collection of its elements (lines and curves).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcelSegment : System.Collections.IEnumerable
    {
        int Count { get; }
        AeccParcelSegmentElement this[object index] { get; }
    }
}
