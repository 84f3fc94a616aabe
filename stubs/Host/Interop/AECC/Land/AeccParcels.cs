// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcels, part of the civil add-on's COM automation: the parcels of
// a site (StandIn.ComParcels).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcels : System.Collections.IEnumerable
    {
        int Count { get; }
        Autodesk.AECC.Interop.Land.AeccParcel this[int l] { get; }
        /// <summary>What applies to all the parcels: SetUserDefinedPropertyClassification(applyWay, name).</summary>
        object Properties { get; }
    }
}
