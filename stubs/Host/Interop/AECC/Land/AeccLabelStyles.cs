// Host stand-in: Autodesk.AECC.Interop.Land.AeccLabelStyles, part of the civil add-on's COM automation; the point label styles of a drawing are StandIn.ComLabelStyles.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccLabelStyles : System.Collections.IEnumerable
    {
        Autodesk.AECC.Interop.Land.AeccLabelStyle Add(string name);
        int Count { get; }
        Autodesk.AECC.Interop.Land.AeccLabelStyle this[object index] { get; }
    }
}
