// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadPolyline, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadPolyline : AcadEntity
    {
        double Area { get; }
        bool Closed { get; set; }
        /// <summary>The vertices as x, y, z triples.</summary>
        object Coordinates { get; set; }
        double Elevation { get; set; }
    }
}
