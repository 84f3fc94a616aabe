// Host stand-in: Autodesk.Civil.DatabaseServices.SurfaceElevationLabel, part of the civil add-on: a spot elevation
// label of a surface (FeatureId) at a location.
using System;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Civil.DatabaseServices.Styles;

namespace Autodesk.Civil.DatabaseServices
{
    [RXName("AeccDbSurfaceElevLabel", "AECC_SURFACE_ELEVATION_LABEL")]
    public partial class SurfaceElevationLabel : Label
    {
        public Point3d Location { get; set; }
        internal override Point3d AnchorPoint => Location;
        public double AnchorMarkerRotationAngle { get; set; }
        public ObjectId AnchorMarkerStyleId { get; set; }
        public bool CanRotate => true;
        /// <summary>Whether the label text was dragged away from its location (to LabelLocation).</summary>
        public bool Dragged { get; set; }
        public Vector3d DraggedOffset => Dragged ? LabelLocation - Location : new Vector3d(0, 0, 0);
        public bool Pinned { get; set; }
        public bool Reversed { get; set; }
        public ObjectId LinetypeId
        {
            get => Database?.Live<LinetypeTableRecord>().Where(l => string.Equals(l.Name, Linetype, StringComparison.OrdinalIgnoreCase)).Select(l => l.ObjectId).FirstOrDefault() ?? ObjectId.Null;
            set => Linetype = ((LinetypeTableRecord)value.Target).Name;
        }

        public static ObjectId Create(ObjectId surfaceId, Point2d location) => Create(surfaceId, new Point3d(location.X, location.Y, 0));
        /// <summary>Adds a spot elevation label of a surface at a plan location (in the surface's database), with the first spot elevation label style.</summary>
        public static ObjectId Create(ObjectId surfaceId, Point3d location)
        {
            var s = surfaceId.Target as Surface ?? throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput, "the label's feature must be a surface");
            var db = s.Database;
            var style = db.Live<LabelStyle>().FirstOrDefault(l => l.Kind == LabelStyleKind.SurfaceSpotElevation);
            var p = new Point3d(location.X, location.Y, s.FindElevationAtXY(location.X, location.Y));
            return db.AddObject(new SurfaceElevationLabel { FeatureId = surfaceId, Location = p, LabelLocation = p, StyleId = style?.ObjectId ?? ObjectId.Null }, db.ModelSpaceId);
        }

        /// <summary>The spot elevation labels of a surface (or with a label style), given its id.</summary>
        public static ObjectIdCollection GetAvailableSurfaceElevationLabelIds(ObjectId surfaceOrStyleId) =>
            new ObjectIdCollection(surfaceOrStyleId.Database.Live<SurfaceElevationLabel>().Where(l => l.FeatureId == surfaceOrStyleId || l.StyleId == surfaceOrStyleId).Select(l => l.ObjectId).ToArray());
    }
}
