// Host stand-in: Autodesk.AECC.Interop.Roadway.AeccCorridor, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.Corridor.
using System;

namespace Autodesk.AECC.Interop.Roadway
{
    public partial interface AeccCorridor
    {
        Autodesk.AECC.Interop.Roadway.AeccBaselines Baselines { get; }
        System.Collections.Generic.IEnumerable<Autodesk.AECC.Interop.Roadway.AeccFeatureLineCodeInfo> FeatureLineCodeInfos { get; }
        string Name { get; set; }
    }
}
