// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcels, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcels : System.Collections.IEnumerable
    {
        double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccParcel this[int l] { get; }
    }
}
