// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadLWPolyline, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadLWPolyline
    {
        object this[object index] { get; }
        double Area { get; set; }
        object Coordinates(int sUserOrder);
        void Delete();
        double Elevation { get; set; }
        double GetBulge(int q_i);
        object IntersectWith(Autodesk.AutoCAD.Interop.Common.AcadLine acadLn1, object acExtendNone);
        object Offset(double value);
    }
}
