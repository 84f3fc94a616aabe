// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfilePVIs, part of the civil add-on's COM automation: the PVIs of a
// profile (StandIn.ComProfilePVIs).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfilePVIs : IAeccProfilePVIs
    {
    }
}
