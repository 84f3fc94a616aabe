// Host stand-in: Autodesk.AECC.Interop.Land.aeccProfileTangent, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface aeccProfileTangent
    {
        double EndElevation { get; set; }
        double EndStation { get; set; }
        double StartElevation { get; set; }
        double StartStation { get; set; }
    }
}
