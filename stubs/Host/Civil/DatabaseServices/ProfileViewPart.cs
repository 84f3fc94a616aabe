// Host stand-in: Autodesk.Civil.DatabaseServices.ProfileViewPart, part of the civil add-on: a pipe or structure of a
// network drawn in a profile view (ModelPartId in ProfileViewId). It is drawn at the part's stations along the view's
// alignment: a pipe as the band between its outside crown and bottom, a structure from its rim down to its sump, its
// width across. Its COM face (AeccGraphProfileNetworkPart) is the same object and is named after the part.
using System;
using System.Collections.Generic;
using Autodesk.AECC.Interop.Pipe;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbGraphProfileNetworkPart", "AECC_GRAPH_PROFILE_NETWORK_PART")]
    public partial class ProfileViewPart : Entity, AeccGraphProfileNetworkPart
    {
        public ObjectId ModelPartId { get; set; }
        public ObjectId ProfileViewId { get; set; }

        public string Name => (ModelPartId.Target as Part)?.Name ?? "";

        /// <summary>The outline corners in the view: for a pipe its start and end at crown and bottom, for a structure rim and sump.</summary>
        protected override IEnumerable<Point3d> Points()
        {
            if (!(ProfileViewId.Target is ProfileView pv) || pv.Alignment == null) yield break;
            if (ModelPartId.Target is Pipe p)
            {
                foreach (var c in new[] { p.StartPoint, p.EndPoint })
                {
                    if (!pv.TryStation(c, out var sta)) continue;
                    yield return pv.PointAt(sta, c.Z + p.OuterHeight / 2);
                    yield return pv.PointAt(sta, c.Z - p.OuterHeight / 2);
                }
            }
            else if (ModelPartId.Target is Structure s && pv.TryStation(s.Location, out var st))
            {
                double half = (s.InnerDiameterOrWidth + 2 * s.WallThickness) / 2;
                yield return pv.PointAt(st - half, s.RimElevation);
                yield return pv.PointAt(st + half, s.SumpElevation);
            }
        }

        string AeccGraphProfileNetworkPart.Name => Name;
        string AeccGraphProfileNetworkPart.Handle => Handle.ToString();
        void AeccGraphProfileNetworkPart.GetBoundingBox(ref object minPoint, ref object maxPoint)
        {
            var e = GeometricExtents;
            minPoint = ComPoint(e.MinPoint); maxPoint = ComPoint(e.MaxPoint);
        }
    }

    public partial class Part
    {
        /// <summary>Draws the part in a profile view (once per view).</summary>
        public void AddToProfileView(ObjectId profileViewId)
        {
            if (!(profileViewId.Target is ProfileView)) throw new ArgumentException("not a profile view");
            foreach (var p in Database.Live<ProfileViewPart>()) if (p.ModelPartId == ObjectId && p.ProfileViewId == profileViewId) return;
            var part = new ProfileViewPart { ModelPartId = ObjectId, ProfileViewId = profileViewId, Layer = Layer };
            Database.AddObject(part, Database.CurrentSpaceId);
        }
        /// <summary>The part as drawn in profile views.</summary>
        internal IEnumerable<ProfileViewPart> ProfileViewParts()
        {
            if (Database == null) yield break;
            foreach (var p in Database.Live<ProfileViewPart>()) if (p.ModelPartId == ObjectId) yield return p;
        }
        /// <summary>A changed part is redrawn in the profile views: there its drawings change too, and a pipe's
        /// structures show its new connection.</summary>
        internal override IEnumerable<DBObject> DrawnBy()
        {
            foreach (var p in ProfileViewParts()) yield return p;
            if (this is Pipe pipe)
                foreach (var s in new[] { pipe.StartStructureId.Target as Structure, pipe.EndStructureId.Target as Structure })
                    if (s != null) foreach (var p in s.ProfileViewParts()) yield return p;
        }
    }
}
