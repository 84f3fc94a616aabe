// Host stand-in: Autodesk.AECC.Interop.Land.AeccSurfaceStyle, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.Styles.SurfaceStyle.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSurfaceStyle
    {
        void Delete();
        string Name { get; set; }
    }
}
