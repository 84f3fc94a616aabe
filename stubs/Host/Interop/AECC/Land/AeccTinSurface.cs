// Host stand-in: Autodesk.AECC.Interop.Land.AeccTinSurface, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.TinSurface.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccTinSurface : AeccSurface
    {
        void AddPointMultiple(double[] points);
        object Boundaries { get; }
        Autodesk.AECC.Interop.Land.AeccSurfaceBreaklines Breaklines { get; }
        Autodesk.AECC.Interop.Land.AeccSurfaceContours Contours { get; }
        object[] ExtractBorder(int type);
        void PasteSurface(Autodesk.AECC.Interop.Land.AeccTinSurface surface);
        object PointFiles { get; }
        object PointGroups { get; }
        void Rebuild();
        object SampleElevations(double x1, double y1, double x2, double y2);
        void Update();
    }
}
