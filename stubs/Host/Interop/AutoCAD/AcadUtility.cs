// Host stand-in: Autodesk.AutoCAD.Interop.AcadUtility, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop
{
    public partial interface AcadUtility
    {
        double AngleFromXAxis(double[] tP, double[] fP);
        double[] PolarPoint(double[] tP, double angle, double leaderStartEnd);
    }
}
