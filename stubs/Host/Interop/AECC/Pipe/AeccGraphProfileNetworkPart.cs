// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccGraphProfileNetworkPart, part of the civil add-on's COM automation: a
// network part drawn in a profile view; served by Autodesk.Civil.DatabaseServices.ProfileViewPart.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccGraphProfileNetworkPart
    {
        void GetBoundingBox(ref object minPoint, ref object maxPoint);
        string Handle { get; }
        /// <summary>The name of the pipe or structure drawn.</summary>
        string Name { get; }
    }
}
