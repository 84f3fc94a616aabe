// Host stand-in: Autodesk.Civil.DatabaseServices.Profile, part of the civil add-on: a profile along an alignment,
// defined by its PVIs (ProfilePVI objects it owns) with parabolic, circular or asymmetric vertical curves at the
// inner ones; its tangents and curves (Entities) and elevations are computed from them. The COM face (AeccProfile,
// its PVIs and Entities) is the same object.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbVAlignment", "AECC_PROFILE")]
    public partial class Profile : Entity, AeccProfile
    {
        public string Name { get; set; } = "";
        public ObjectId AlignmentId { get; set; }
        /// <summary>Stand-in only: the kind of profile (existing ground from a surface, finished ground by layout).</summary>
        public AeccProfileType ProfileType { get; set; } = AeccProfileType.aeccFinishedGround;
        public ObjectId DataSourceId { get; set; }
        public bool IsReferenceObject { get; set; }

        /// <summary>The PVIs in station order.</summary>
        public ProfilePVICollection PVIs => new ProfilePVICollection(this);
        internal List<ProfilePVI> SortedPVIs => IsNewObject ? new List<ProfilePVI>() : Database.OwnedBy(ObjectId).OfType<ProfilePVI>().OrderBy(p => p.Station).ToList();
        public double StartingStation => SortedPVIs.Select(p => p.Station).DefaultIfEmpty(0).First();
        public double EndingStation => SortedPVIs.Select(p => p.Station).DefaultIfEmpty(0).Last();
        /// <summary>The tangents and vertical curves, first to last.</summary>
        public ProfileEntityCollection Entities => new ProfileEntityCollection(Layout());

        /// <summary>The elevation at a station; a station beyond the ends fails.</summary>
        public double ElevationAt(double station)
        {
            const double tol = 1e-8;
            var pvis = SortedPVIs;
            if (pvis.Count == 0 || station < pvis[0].Station - tol || station > pvis.Last().Station + tol) throw new ArgumentException("station " + station + " is off the profile " + Name);
            foreach (var e in Layout()) if (station <= e.EndStation + tol) return e.ElevationAt(station);
            return pvis.Last().Elevation;
        }

        internal ProfilePVI AddPVI(double station, double elevation, AeccProfilePVICurveType type, double length1 = 0, double length2 = 0)
        {
            if (SortedPVIs.Any(p => Math.Abs(p.Station - station) < 1e-9)) throw new ArgumentException("there is a PVI at station " + station + " already");
            var a = Database.TryGetObjectId(AlignmentId.Handle.Value).Target as Alignment;
            if (a != null && (station < a.StartingStation - 1e-6 || station > a.EndingStation + 1e-6)) throw new ArgumentException("station " + station + " is off the alignment");
            var p = new ProfilePVI { Station = station, Elevation = elevation, CurveType = type };
            switch (type)
            {
                case AeccProfilePVICurveType.aeccParabola: p.CurveLength = length1; break;
                case AeccProfilePVICurveType.aeccProfileArc: p.Radius = length1; break;
                case AeccProfilePVICurveType.aeccAsymmetric: p.Length1 = length1; p.Length2 = length2; break;
            }
            ComWrite(() => Database.AddObject(p, ObjectId));
            return p;
        }

        /// <summary>
        /// The tangents and curves from the PVIs. A curve at an inner PVI spans Length1 before it and Length2 after it
        /// (half the curve length each for a parabola; a circular curve is taken as the parabola of length R x grade change).
        /// </summary>
        internal List<ProfileEntity> Layout()
        {
            var p = SortedPVIs; var list = new List<ProfileEntity>();
            if (p.Count < 2) return list;
            double Grade(int i) => (p[i + 1].Elevation - p[i].Elevation) / (p[i + 1].Station - p[i].Station);
            var curves = new ProfileEntity[p.Count];
            for (int i = 1; i < p.Count - 1; i++)
            {
                var (l1, l2) = p[i].Lengths(Grade(i - 1), Grade(i));
                if (l1 + l2 <= 0) continue;
                ProfileEntity c;
                switch (p[i].CurveType)
                {
                    case AeccProfilePVICurveType.aeccProfileArc: c = new ProfileCircular { Radius = p[i].Radius }; break;
                    case AeccProfilePVICurveType.aeccAsymmetric: c = new ProfileParabolaAsymmetric(); break;
                    default: c = new ProfileParabolaSymmetric(); break;
                }
                c.Set(p[i].Station - l1, p[i].Station + l2, p[i].Station, p[i].Elevation, Grade(i - 1), Grade(i));
                curves[i] = c;
            }
            double from = p[0].Station;
            for (int i = 0; i < p.Count - 1; i++)
            {
                double to = curves[i + 1]?.StartStation ?? p[i + 1].Station;
                if (to - from > 1e-9) { var t = new ProfileTangent(); t.Set(from, to, p[i].Station, p[i].Elevation, Grade(i), Grade(i)); list.Add(t); }
                if (curves[i + 1] != null) { list.Add(curves[i + 1]); from = curves[i + 1].EndStation; } else from = p[i + 1].Station;
            }
            for (int i = 0; i < list.Count; i++) { list[i].EntityId = i + 1; list[i].EntityBefore = i; list[i].EntityAfter = i + 2 > list.Count ? 0 : i + 2; }
            return list;
        }

        // ---------- COM ----------
        AeccAlignment AeccProfile.Alignment => AlignmentId.Target as AeccAlignment;
        object AeccProfile.DisplayName => Name;
        double AeccProfile.EndingStation => EndingStation;
        double AeccProfile.StartingStation => StartingStation;
        object AeccProfile.Entities => new StandIn.ComProfileEntities(Layout());
        string AeccProfile.Handle => Handle.ToString();
        object AeccProfile.PVIs => new StandIn.ComProfilePVIs(this);
        object AeccProfile.Style { get => StyleId.Target; set => ComWrite(() => StyleId = StandIn.ComProfiles.StyleOf<Styles.ProfileStyle>(Database, value)); }
        string AeccProfile.StyleName => (StyleId.Target as Styles.StyleBase)?.Name ?? "";
        AeccProfileType AeccProfile.Type { get => ProfileType; set => ComWrite(() => ProfileType = value); }
        void AeccProfile.Delete() => ComWrite(() => Erase());
        void AeccProfile.Update() { }
    }

    /// <summary>The PVIs of a profile, in station order.</summary>
    public sealed class ProfilePVICollection : IEnumerable<ProfilePVI>
    {
        private readonly Profile profile;
        internal ProfilePVICollection(Profile p) { profile = p; }
        public int Count => profile.SortedPVIs.Count;
        public ProfilePVI this[int index] => profile.SortedPVIs[index];
        public ProfilePVI AddPVI(double station, double elevation) => profile.AddPVI(station, elevation, AeccProfilePVICurveType.aeccProfileTangent);
        public IEnumerator<ProfilePVI> GetEnumerator() => profile.SortedPVIs.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>The tangents and curves of a profile by id (1 to Count), linked by EntityBefore and EntityAfter.</summary>
    public sealed class ProfileEntityCollection : IEnumerable<ProfileEntity>
    {
        private readonly List<ProfileEntity> items;
        internal ProfileEntityCollection(List<ProfileEntity> l) { items = l; }
        public int Count => items.Count;
        public int FirstEntity => items.Count == 0 ? 0 : items[0].EntityId;
        public int LastEntity => items.Count == 0 ? 0 : items.Last().EntityId;
        public ProfileEntity this[int index] => items[index];
        public ProfileEntity EntityAtId(int id) => items.FirstOrDefault(e => e.EntityId == id) ?? throw new ArgumentException("the profile has no entity " + id);
        public IEnumerator<ProfileEntity> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
