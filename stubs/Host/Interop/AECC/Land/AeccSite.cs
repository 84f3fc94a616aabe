// Host stand-in: Autodesk.AECC.Interop.Land.AeccSite, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSite
    {
        object Alignments { get; set; }
        string Name { get; set; }
        object Parcels { get; set; }
        object ParcelSegments { get; set; }
    }
}
