// Host stand-in: Autodesk.AECC.Interop.Land.AeccProfileCurveAsymmetric, part of the civil add-on's COM automation; served by the
// profile entities of Autodesk.Civil.DatabaseServices (ProfileEntity).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccProfileCurveAsymmetric
    {
        double StartStation { get; }
        double EndStation { get; }
        double StartElevation { get; }
        double EndElevation { get; }
        double Length { get; }
        AeccProfileEntityType Type { get; }
        double PVIStation { get; }
        double PVIElevation { get; }
    }
}
