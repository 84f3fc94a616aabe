// Host stand-in: Autodesk.AECC.Interop.Land.AeccPointGroups, part of the civil add-on's COM automation; the point groups of a drawing (StandIn.ComPointGroups).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPointGroups : System.Collections.IEnumerable
    {
        Autodesk.AECC.Interop.Land.AeccPointGroup Add(string name);
        int Count { get; }
        Autodesk.AECC.Interop.Land.AeccPointGroup this[object index] { get; }
    }
}
