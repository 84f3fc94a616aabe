// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfilePVIs, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfilePVIs
    {
        double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccProfilePVI this[int qLt_ii] { get; }
        Autodesk.AECC.Interop.Land.AeccProfilePVI ItemAt(double station, double elevation);
    }
}
