// Host stand-in: Autodesk.AECC.Interop.Land.AeccTinVolumeSurface, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccTinVolumeSurface
    {
        void Delete();
        double OutputTriangles { get; set; }
        void Rebuild();
        object Statistics { get; set; }
        void Update();
    }
}
