// Host stand-in: Autodesk.AECC.Interop.Land.AeccSite, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.Site.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSite
    {
        object Alignments { get; }
        string Name { get; set; }
        object Parcels { get; }
        object ParcelSegments { get; }
        object FeatureLines { get; }
    }
}
