// Host stand-in: Autodesk.AECC.Interop.Roadway.AeccBaselineFeatureLines, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Roadway
{
    public partial interface AeccBaselineFeatureLines
    {
        Autodesk.AECC.Interop.Roadway.AeccFeatureLinesCol FeatureLinesCol { get; }
    }
}
