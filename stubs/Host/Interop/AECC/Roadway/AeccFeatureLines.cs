// Host stand-in: Autodesk.AECC.Interop.Roadway.AeccFeatureLines, part of the civil add-on's COM automation: the
// corridor feature lines of one code.
using System;

namespace Autodesk.AECC.Interop.Roadway
{
    public partial interface AeccFeatureLines : System.Collections.IEnumerable
    {
        double Count { get; }
        /// <summary>The code (an AeccFeatureLineCodeInfo).</summary>
        object FeatureLineCodeInfo { get; }
        Autodesk.AECC.Interop.Roadway.AeccFeatureLine this[int i] { get; }
    }
}
