// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcels, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcels : System.Collections.IEnumerable
    {
        int Count { get; }
        AeccParcel this[object index] { get; }
        object Properties { get; }
    }
}
