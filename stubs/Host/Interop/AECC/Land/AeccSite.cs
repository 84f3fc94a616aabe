// Host stand-in: Autodesk.AECC.Interop.Land.AeccSite, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSite
    {
        object Alignments { get; }
        AeccLandFeatureLines FeatureLines { get; }
        string Name { get; set; }
        AeccParcels Parcels { get; }
        AeccParcelSegments ParcelSegments { get; }
    }
}
