// Host stand-in: Autodesk.AECC.Interop.Land.AeccSites, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSites : System.Collections.IEnumerable
    {
        void Add(string arg0);
        double Count { get; set; }
        object this[int i] { get; }
        object Parcels { get; set; }
    }
}
