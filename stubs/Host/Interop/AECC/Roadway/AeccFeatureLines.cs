// Host stand-in: Autodesk.AECC.Interop.Roadway.AeccFeatureLines, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Roadway
{
    public partial interface AeccFeatureLines
    {
        double Count { get; set; }
        object FeatureLineCodeInfo { get; set; }
        Autodesk.AECC.Interop.Roadway.AeccFeatureLine this[int k] { get; }
    }
}
