// Host stand-in: Autodesk.AECC.Interop.Land.AeccSurface, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.Surface (the drawing's surface objects).
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSurface
    {
        void Delete();
        double FindElevationAtXY(double x, double y);
        /// <summary>Low and high corners (x, y, z) of the surface's points.</summary>
        void GetBoundingBox(ref object low, ref object high);
        string Handle { get; }
        string Name { get; set; }
        /// <summary>x, y, z of each triangle's three corners, one after the other (a Double array).</summary>
        object OutputTriangles { get; }
        object Statistics { get; }
        string Style { get; set; }
        string StyleName { get; }
        object SurfaceAnalysis { get; }
        AeccSurfaceType Type { get; }
    }
}
