// Host stand-in: Autodesk.AECC.Interop.Land.AeccSurface, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSurface
    {
        void Delete();
        double FindElevationAtXY(double updateX, double updateY);
        void GetBoundingBox(double[] dblLow, double[] dblHigh);
        string Handle { get; set; }
        string Name { get; set; }
        double[] OutputTriangles { get; set; }
        object Statistics { get; set; }
        string Style { get; set; }
        object SurfaceAnalysis { get; set; }
        object Type { get; set; }
    }
}
