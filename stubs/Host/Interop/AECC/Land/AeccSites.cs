// Host stand-in: Autodesk.AECC.Interop.Land.AeccSites, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSites : System.Collections.IEnumerable
    {
        AeccSite Add(string name);
        int Count { get; }
        AeccSite this[object index] { get; }
    }
}
