// Host stand-in: Autodesk.Civil.DatabaseServices.FeatureLine, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class FeatureLine : Entity
    {
        public static Autodesk.AutoCAD.DatabaseServices.ObjectId Create(string toString, Autodesk.AutoCAD.DatabaseServices.ObjectId objectId) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.Geometry.Point3d EndPoint { get; set; }
        public Autodesk.AutoCAD.Geometry.Point3d GetPointAtDist(double rdst) { throw new NotImplementedException(); }
        public void InsertElevationPoint(Autodesk.AutoCAD.Geometry.Point3d pt) { throw new NotImplementedException(); }
        public double Length2D { get; set; }
        public void SetPointElevation(int i, double arg1) { throw new NotImplementedException(); }
    }
}
