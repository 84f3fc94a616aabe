// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcelStyle, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcelStyle
    {
        void Delete();
        object Name { get; set; }
    }
}
