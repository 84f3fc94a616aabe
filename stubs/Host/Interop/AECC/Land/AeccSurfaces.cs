// Host stand-in: Autodesk.AECC.Interop.Land.AeccSurfaces, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSurfaces : System.Collections.IEnumerable
    {
        Autodesk.AECC.Interop.Land.AeccTinSurface AddTinSurface(Autodesk.AECC.Interop.Land.AeccTinCreationData tinData);
        Autodesk.AECC.Interop.Land.AeccSurface AddTinVolumeSurface(Autodesk.AECC.Interop.Land.AeccTinVolumeCreationData oAeccSurfaceVolCriData);
        double Count { get; set; }
        object this[object i] { get; }
        void Remove(string text);
    }
}
