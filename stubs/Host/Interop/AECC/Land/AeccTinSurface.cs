// Host stand-in: Autodesk.AECC.Interop.Land.AeccTinSurface, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccTinSurface
    {
        void AddPointMultiple(double[] outpts);
        object Boundaries { get; set; }
        Autodesk.AECC.Interop.Land.AeccSurfaceBreaklines Breaklines { get; set; }
        Autodesk.AECC.Interop.Land.AeccSurfaceContours Contours { get; set; }
        void Delete();
        object[] ExtractBorder(int arg0);
        double FindElevationAtXY(object x, object y);
        void GetBoundingBox(object pnt1, object pnt2);
        string Name { get; set; }
        object OutputTriangles { get; set; }
        void PasteSurface(Autodesk.AECC.Interop.Land.AeccTinSurface oAeccTinSurfTwo);
        object PointFiles { get; set; }
        object PointGroups { get; set; }
        void Rebuild();
        object SampleElevations(double arg0, double arg1, double arg2, double arg3);
        object Statistics { get; set; }
        void Update();
    }
}
