// Host stand-in: the network parts drawn in a profile view (Autodesk.Civil.DatabaseServices.ProfileView): the view's
// points at stations and elevations, the stations of plan points along its alignment, and which drawn profiles and
// parts use their override style; a changed PVI changes its profile.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class ProfileView
    {
        /// <summary>Persisted: the names of the profiles and parts drawn with their override style.</summary>
        [Persisted] internal List<string> OverrideStyleUsed { get; set; } = new List<string>();
        /// <summary>Persisted: the override style of each profile or part, by name.</summary>
        [Persisted] internal Dictionary<string, ObjectId> OverrideStyles { get; set; } = new Dictionary<string, ObjectId>();

        internal Alignment Alignment => AlignmentId.Target as Alignment;
        /// <summary>The network parts drawn in the view.</summary>
        internal IEnumerable<ProfileViewPart> Parts => Database == null ? Enumerable.Empty<ProfileViewPart>() : Database.Live<ProfileViewPart>().Where(p => p.ProfileViewId == ObjectId).ToList();

        /// <summary>Stand-in only: the drawing point of a station and elevation.</summary>
        internal Point3d PointAt(double station, double elevation)
        {
            double x = 0, y = 0;
            FindXYAtStationAndElevation(station, elevation, ref x, ref y);
            return new Point3d(x, y, 0);
        }

        /// <summary>The station of a plan point along the view's alignment; false when it lies beside none of it.</summary>
        internal bool TryStation(Point3d p, out double station)
        {
            double sta = 0, off = 0; station = 0;
            try { Alignment.StationOffset(p.X, p.Y, ref sta, ref off); } catch (ArgumentException) { return false; }
            station = sta; return true;
        }
    }

    public partial class ProfilePVI
    {
        /// <summary>A changed PVI changes its profile.</summary>
        internal override IEnumerable<DBObject> DrawnBy() { if (OwnerId.Target is Profile p) yield return p; }
    }
}
