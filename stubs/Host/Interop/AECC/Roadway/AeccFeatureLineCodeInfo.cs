// Host stand-in: Autodesk.AECC.Interop.Roadway.AeccFeatureLineCodeInfo, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Roadway
{
    public partial interface AeccFeatureLineCodeInfo
    {
        object CodeName { get; }
    }
}
