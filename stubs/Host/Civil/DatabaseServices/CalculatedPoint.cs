// Host stand-in: Autodesk.Civil.DatabaseServices.CalculatedPoint, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class CalculatedPoint
    {
        public Autodesk.AutoCAD.Geometry.Point3d StationOffsetElevationToBaseline { get; set; }
    }
}
