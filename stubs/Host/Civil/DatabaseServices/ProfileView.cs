// Host stand-in: Autodesk.Civil.DatabaseServices.ProfileView, part of the civil add-on: a graph of an alignment's
// profiles. Its lower left corner (Location) shows StationStart at ElevationMin; stations run one drawing unit per
// unit to the right (to the left when its style's direction is right to left), elevations VerticalScale units per
// unit upwards. The COM face (AeccProfileView) is the same object.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbGraphProfile", "AECC_PROFILE_VIEW")]
    public partial class ProfileView : Entity, AeccProfileView
    {
        public string Name { get; set; } = "";
        public ObjectId AlignmentId { get; set; }
        public Point3d Location { get; set; }
        public double StationStart { get; set; }
        public double StationEnd { get; set; }
        public double ElevationMin { get; set; }
        public double ElevationMax { get; set; }
        public double VerticalScale { get; set; } = 1;
        public object Bands { get; set; }

        private bool RightToLeft => (StyleId.Target as Styles.ProfileViewStyle)?.Direction == Styles.GraphDirectionType.Right_To_Left;
        private double Width => StationEnd - StationStart;

        /// <summary>The drawing point of a station and elevation.</summary>
        public void FindXYAtStationAndElevation(double station, double elevation, ref double x, ref double y)
        {
            x = RightToLeft ? Location.X + (StationEnd - station) : Location.X + (station - StationStart);
            y = Location.Y + (elevation - ElevationMin) * VerticalScale;
        }

        /// <summary>The station and elevation of a drawing point.</summary>
        public void FindStationAndElevationAtXY(double x, double y, ref double station, ref double elevation)
        {
            station = RightToLeft ? StationEnd - (x - Location.X) : StationStart + (x - Location.X);
            elevation = ElevationMin + (y - Location.Y) / VerticalScale;
        }

        /// <summary>The profiles of the view's alignment, each drawn, then the network parts drawn in the view (by name).</summary>
        public IEnumerable<GraphOverride> GraphOverrides =>
            (((Alignment)AlignmentId.Target)?.ProfilesOf().Select(p => new GraphOverride(this, p.Name, p.ObjectId)) ?? Enumerable.Empty<GraphOverride>())
            .Concat(Parts.Select(p => new GraphOverride(this, p.Name, ObjectId.Null))).ToList();

        /// <summary>How the view draws one profile or network part; UseOverrideStyle and OverrideStyleId are kept by the view.</summary>
        public sealed class GraphOverride
        {
            private readonly ProfileView view;
            internal GraphOverride(ProfileView v, string name, ObjectId profileId) { view = v; ProfileId = profileId; ProfileName = name; }
            public ObjectId ProfileId { get; }
            public string ProfileName { get; }
            public bool Draw { get; set; } = true;
            public bool UseOverrideStyle
            {
                get => view.OverrideStyleUsed.Contains(ProfileName);
                set { view.UpgradeOpen(); if (value) view.OverrideStyleUsed.Add(ProfileName); else view.OverrideStyleUsed.Remove(ProfileName); }
            }
            public ObjectId OverrideStyleId
            {
                get => view.OverrideStyles.TryGetValue(ProfileName, out var id) ? id : ObjectId.Null;
                set { view.UpgradeOpen(); view.OverrideStyles[ProfileName] = value; }
            }
        }

        protected override IEnumerable<Point3d> Points() { yield return Location; yield return new Point3d(Location.X + Width, Location.Y + (ElevationMax - ElevationMin) * VerticalScale, 0); }

        // ---------- COM ----------
        AeccAlignment AeccProfileView.Parent => AlignmentId.Target as AeccAlignment;
        object AeccProfileView.Style => StyleId.Target;
        long AeccProfileView.ObjectID => ObjectId.OldId;
        void AeccProfileView.GetBoundingBox(ref object min, ref object max)
        {
            var e = GeometricExtents;
            min = ComPoint(e.MinPoint); max = ComPoint(e.MaxPoint);
        }
    }
}
