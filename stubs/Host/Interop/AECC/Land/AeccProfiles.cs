// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfiles, part of the civil add-on's COM automation: the profiles of
// an alignment, by position or name (StandIn.ComProfiles).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfiles : System.Collections.IEnumerable
    {
        int Count { get; }
        Autodesk.AECC.Interop.Land.AeccProfile this[object index] { get; }
        Autodesk.AECC.Interop.Land.AeccProfile Add(string name, AeccProfileType type, object style);
    }
}
