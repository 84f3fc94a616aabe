// Host stand-in: Autodesk.AECC.Interop.Land.AeccLabelStyle, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccLabelStyle
    {
        void Delete();
        object LabelProperties { get; set; }
        string Name();
        object TextComponents { get; set; }
    }
}
