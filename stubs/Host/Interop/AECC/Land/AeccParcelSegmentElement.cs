// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcelSegmentElement, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcelSegmentElement
    {
        double EndX { get; }
        double EndY { get; }
        double EndZ { get; }
        /// <summary>The parcel segment the element belongs to (Nothing when no segment of the site holds it).</summary>
        AeccParcelSegment ParcelSegment { get; }
        double StartX { get; }
        double StartY { get; }
        double StartZ { get; }
    }
}
