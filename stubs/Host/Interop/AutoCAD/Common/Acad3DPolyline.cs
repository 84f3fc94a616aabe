// Host stand-in: Autodesk.AutoCAD.Interop.Common.Acad3DPolyline, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface Acad3DPolyline : AcadEntity
    {
        bool Closed { get; set; }
        object Coordinates { get; set; }
        void Move(double[] fromPoint, double[] toPoint);
    }
}
