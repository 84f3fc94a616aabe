// Host stand-in: Autodesk.AECC.Interop.Roadway.AeccFeatureLine, part of the civil add-on's COM automation: a corridor
// feature line.
using System;

namespace Autodesk.AECC.Interop.Roadway
{
    public partial interface AeccFeatureLine
    {
        string CodeName { get; }
        Autodesk.AECC.Interop.Roadway.AeccFeatureLinePoints FeatureLinePoints { get; }
    }
}
