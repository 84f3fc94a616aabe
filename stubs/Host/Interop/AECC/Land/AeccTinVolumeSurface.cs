// Host stand-in: Autodesk.AECC.Interop.Land.AeccTinVolumeSurface, part of the civil add-on's COM automation;
// served by Autodesk.Civil.DatabaseServices.TinVolumeSurface.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccTinVolumeSurface : AeccSurface
    {
        void Rebuild();
        void Update();
    }
}
