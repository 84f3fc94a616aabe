// Host stand-in: Autodesk.Civil.DatabaseServices.CogoPoint, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class CogoPoint : Entity
    {
        public double Easting { get; set; }
        public double Elevation { get; set; }
        public string FullDescription { get; set; }
        public object GetUDPValue(object aString) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.Geometry.Point3d LabelLocation { get; set; }
        public double LabelRotation { get; set; }
        public object Latitude { get; set; }
        public Autodesk.AutoCAD.Geometry.Point3d Location { get; set; }
        public object Longitude { get; set; }
        public double Northing { get; set; }
        public object PointNumber { get; set; }
        public string RawDescription { get; set; }
    }
}
