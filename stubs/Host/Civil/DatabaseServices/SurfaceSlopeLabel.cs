// Host stand-in: Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel, part of the civil add-on: a slope label of a
// surface (FeatureId) at one point, or between two points.
using System;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Civil.DatabaseServices.Styles;

namespace Autodesk.Civil.DatabaseServices
{
    [RXName("AeccDbSurfaceSlopeLabel", "AECC_SURFACE_SLOPE_LABEL")]
    public partial class SurfaceSlopeLabel : Label
    {
        public Point3d Location { get; set; }
        internal override Point3d AnchorPoint => Location;
        public Point3d Location2 { get; set; }
        public SurfaceSlopeLabelType SlopeLabelType { get; set; }
        public bool Reversed { get; set; }
        public bool IsDragged { get; set; }
        public bool Dragged() => IsDragged;

        public static ObjectId Create(ObjectId surfaceId, Point2d location) => Add(surfaceId, location, location, SurfaceSlopeLabelType.OnePoint);
        public static ObjectId Create(ObjectId surfaceId, Point2d location, Point2d location2) => Add(surfaceId, location, location2, SurfaceSlopeLabelType.TwoPoint);
        private static ObjectId Add(ObjectId surfaceId, Point2d a, Point2d b, SurfaceSlopeLabelType type)
        {
            var s = surfaceId.Target as Surface ?? throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput, "the label's feature must be a surface");
            var db = s.Database;
            var style = db.Live<LabelStyle>().FirstOrDefault(l => l.Kind == LabelStyleKind.SurfaceSlope);
            var p = new Point3d(a.X, a.Y, s.FindElevationAtXY(a.X, a.Y));
            var q = new Point3d(b.X, b.Y, s.FindElevationAtXY(b.X, b.Y));
            return db.AddObject(new SurfaceSlopeLabel { FeatureId = surfaceId, Location = p, Location2 = q, LabelLocation = p, SlopeLabelType = type, StyleId = style?.ObjectId ?? ObjectId.Null }, db.ModelSpaceId);
        }
    }
}
