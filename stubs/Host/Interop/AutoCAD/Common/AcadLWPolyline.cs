// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadLWPolyline, part of the CAD host's COM automation; served by
// Autodesk.AutoCAD.DatabaseServices.Polyline.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadLWPolyline
    {
        /// <summary>The x, y of a vertex.</summary>
        object this[object index] { get; }
        double Area { get; }
        /// <summary>The vertices as x, y pairs.</summary>
        object Coordinates { get; set; }
        void Delete();
        double Elevation { get; set; }
        double GetBulge(int index);
        object IntersectWith(Autodesk.AutoCAD.Interop.Common.AcadLine acadLn1, object acExtendNone);
        object Offset(double value);
    }
}
