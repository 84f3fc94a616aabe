// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadLWPolyline, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadLWPolyline : AcadEntity
    {
        /// <summary>The x, y of a vertex.</summary>
        object this[object index] { get; }
        double Area { get; }
        bool Closed { get; set; }
        /// <summary>The vertices as x, y pairs.</summary>
        object Coordinates { get; set; }
        double Elevation { get; set; }
        void Delete();
        double GetBulge(int index);
        object IntersectWith(Autodesk.AutoCAD.Interop.Common.AcadEntity other, object extendOption);
        object Offset(double distance);
    }
}
