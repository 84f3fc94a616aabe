// Host stand-in: Autodesk.AECC.Interop.Land.AeccPointStyle, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.Styles.PointStyle.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPointStyle
    {
        void Delete();
        AeccMarkerDisplayType MarkerType { get; set; }
        string Name { get; set; }
    }
}
