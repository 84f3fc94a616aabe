// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfiles, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfiles : System.Collections.IEnumerable
    {
        object Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccProfile this[int qLt_kk] { get; }
    }
}
