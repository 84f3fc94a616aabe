// Host stand-in: Autodesk.AutoCAD.Interop.AcadUtility, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop
{
    public partial interface AcadUtility
    {
        double AngleFromXAxis(double[] from, double[] to);
        double[] PolarPoint(double[] from, double angle, double distance);
    }
}
