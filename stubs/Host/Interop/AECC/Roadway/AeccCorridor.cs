// Host stand-in: Autodesk.AECC.Interop.Roadway.AeccCorridor, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Roadway
{
    public partial interface AeccCorridor
    {
        Autodesk.AECC.Interop.Roadway.AeccBaselines Baselines { get; set; }
        System.Collections.Generic.IEnumerable<Autodesk.AECC.Interop.Roadway.AeccFeatureLineCodeInfo> FeatureLineCodeInfos { get; set; }
        string Name { get; set; }
    }
}
