// Host stand-in: Autodesk.AECC.Interop.Land.AeccSites, part of the civil add-on's COM automation: the sites of a
// drawing (StandIn.ComSites).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSites : System.Collections.IEnumerable
    {
        Autodesk.AECC.Interop.Land.AeccSite Add(string name);
        int Count { get; }
        Autodesk.AECC.Interop.Land.AeccSite this[object index] { get; }
    }
}
