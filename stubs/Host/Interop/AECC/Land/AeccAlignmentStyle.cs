// Host stand-in: Autodesk.AECC.Interop.Land.AeccAlignmentStyle, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccAlignmentStyle
    {
        void Delete();
        object Name { get; set; }
    }
}
