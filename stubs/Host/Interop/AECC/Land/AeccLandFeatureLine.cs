// Host stand-in: Autodesk.AECC.Interop.Land.AeccLandFeatureLine, part of the civil add-on's COM automation: the
// feature line interface of part 010 with the properties callers read.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccLandFeatureLine : IAeccLandFeatureLine
    {
        string Style { get; set; }
    }
}
