// Host stand-in: Autodesk.AECC.Interop.Land.AeccSurfaces, part of the civil add-on's COM automation; served by
// StandIn.ComSurfaces (the drawing's surfaces).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSurfaces : System.Collections.IEnumerable
    {
        Autodesk.AECC.Interop.Land.AeccTinSurface AddTinSurface(Autodesk.AECC.Interop.Land.AeccTinCreationData data);
        Autodesk.AECC.Interop.Land.AeccTinVolumeSurface AddTinVolumeSurface(Autodesk.AECC.Interop.Land.AeccTinVolumeCreationData data);
        double Count { get; }
        object this[object i] { get; }
        void Remove(string name);
    }
}
