// Host stand-in: Autodesk.AECC.Interop.Land.AeccPointLabelStyles, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPointLabelStyles
    {
        object this[object index] { get; }
    }
}
