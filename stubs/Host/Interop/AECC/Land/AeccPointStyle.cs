// Host stand-in: Autodesk.AECC.Interop.Land.AeccPointStyle, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPointStyle
    {
        void Delete();
        object MarkerType { get; set; }
        string Name { get; set; }
    }
}
