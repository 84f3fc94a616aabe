// Host stand-in: the COM automation collections of alignments, profiles and profile views of the civil add-on
// (an alignment's Profiles and ProfileViews, a profile's PVIs and its PVI objects), served by the model's objects.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;

namespace StandIn
{
    /// <summary>The profiles of an alignment.</summary>
    public sealed class ComProfiles : ComList<AeccProfile>, AeccProfiles
    {
        private readonly Alignment al;
        internal ComProfiles(Alignment a) : base(a.ProfilesOf().Cast<AeccProfile>(), p => p.Name) { al = a; }
        public AeccProfile this[object index] => Find(index);
        /// <summary>A new profile without PVIs; the style is a style object or a style name.</summary>
        public AeccProfile Add(string name, AeccProfileType type, object style)
        {
            var db = al.Database;
            if (string.IsNullOrEmpty(name) || db.Live<Profile>().Any(p => p.AlignmentId == al.ObjectId && string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase)))
                throw new ArgumentException("the profile name " + name + " is empty or taken");
            var p = new Profile { Name = name, AlignmentId = al.ObjectId, ProfileType = type, StyleId = StyleOf<ProfileStyle>(db, style), Layer = al.Layer };
            al.ComWrite(() => ((BlockTableRecord)db.ModelSpaceId.Target).AppendEntity(p));
            return p;
        }
        /// <summary>The id of a style given as a style object or as a style name; a missing one fails.</summary>
        internal static ObjectId StyleOf<T>(Database db, object style) where T : StyleBase =>
            style is StyleBase s ? s.ObjectId : StyleBase.Named<T>(db, Convert.ToString(style))?.ObjectId ?? throw new ArgumentException("there is no style " + style);
    }

    /// <summary>The profile views of an alignment.</summary>
    public sealed class ComProfileViews : ComList<AeccProfileView>, AeccProfileViews
    {
        internal ComProfileViews(IEnumerable<ProfileView> l) : base(l.Cast<AeccProfileView>(), v => v.Name) { }
        public new int Count => base.Count;
        public AeccProfileView Item(object index) => Find(index);
    }

    /// <summary>The PVIs of a profile in station order; each item is a PVI object of its curve's kind.</summary>
    public sealed class ComProfilePVIs : AeccProfilePVIs
    {
        private readonly Profile profile;
        internal ComProfilePVIs(Profile p) { profile = p; }
        public int Count => profile.SortedPVIs.Count;
        public AeccProfilePVI Item(int index) => index >= 0 && index < Count ? ComProfilePVI.Of(profile.SortedPVIs[index]) : throw new ArgumentException("there is no PVI " + index);
        /// <summary>The PVI nearest to a station and elevation.</summary>
        public AeccProfilePVI ItemAt(double station, double elevation) =>
            ComProfilePVI.Of(profile.SortedPVIs.OrderBy(p => Math.Abs(p.Station - station) + Math.Abs(p.Elevation - elevation)).FirstOrDefault() ?? throw new ArgumentException("the profile has no PVIs"));
        /// <summary>Adds a PVI: Param1 is the curve length (parabola), radius (arc) or first length (asymmetric), Param2 the second length.</summary>
        public AeccProfilePVI Add(double station, double elevation, AeccProfilePVICurveType curveType, object param1 = null, object param2 = null) =>
            ComProfilePVI.Of(profile.AddPVI(station, elevation, curveType, param1 == null || param1 is System.Reflection.Missing ? 0 : Convert.ToDouble(param1), param2 == null || param2 is System.Reflection.Missing ? 0 : Convert.ToDouble(param2)));
        public void Remove(object pvi) => profile.ComWrite(() => ((ComProfilePVI)pvi).Pvi.Erase());
        public void RemoveAt(double station, double elevation) => Remove(ItemAt(station, elevation));
        public IEnumerator GetEnumerator() => profile.SortedPVIs.Select(ComProfilePVI.Of).ToList().GetEnumerator();
    }

    /// <summary>A PVI through automation. Moving it keeps it between its neighbours; grades move the PVI at their far end.</summary>
    public class ComProfilePVI : AeccProfilePVI
    {
        internal readonly ProfilePVI Pvi;
        protected ComProfilePVI(ProfilePVI p) { Pvi = p; }
        internal static ComProfilePVI Of(ProfilePVI p)
        {
            switch (p.CurveType)
            {
                case AeccProfilePVICurveType.aeccParabola: return new Parabolic(p);
                case AeccProfilePVICurveType.aeccProfileArc: return new Circular(p);
                case AeccProfilePVICurveType.aeccAsymmetric: return new Asymmetric(p);
                default: return new ComProfilePVI(p);
            }
        }
        private List<ProfilePVI> All => Pvi.Owner.SortedPVIs;
        private int Index => All.FindIndex(x => x.ObjectId == Pvi.ObjectId);
        private ProfilePVI Near(int step) { var l = All; var i = Index + step; return i >= 0 && i < l.Count ? l[i] : null; }
        protected void Write(Action a) => Pvi.Owner.ComWrite(() => { Pvi.Owner.Database.TransactionManager.TopTransaction?.Track(Pvi); a(); });
        public double Station
        {
            get => Pvi.Station;
            set
            {
                var prev = Near(-1); var next = Near(1);
                if ((prev != null && value <= prev.Station) || (next != null && value >= next.Station)) throw new ArgumentException("the PVI station is out of range");
                Write(() => Pvi.Station = value);
            }
        }
        public double Elevation { get => Pvi.Elevation; set => Write(() => Pvi.Elevation = value); }
        /// <summary>The grade from the PVI before; setting it moves this PVI's elevation.</summary>
        public double GradeIn
        {
            get { var p = Near(-1) ?? throw new ArgumentException("the first PVI has no grade in"); return (Pvi.Elevation - p.Elevation) / (Pvi.Station - p.Station); }
            set { var p = Near(-1) ?? throw new ArgumentException("the first PVI has no grade in"); Write(() => Pvi.Elevation = p.Elevation + value * (Pvi.Station - p.Station)); }
        }
        /// <summary>The grade to the PVI after; setting it moves that PVI's elevation.</summary>
        public double GradeOut
        {
            get { var n = Near(1) ?? throw new ArgumentException("the last PVI has no grade out"); return (n.Elevation - Pvi.Elevation) / (n.Station - Pvi.Station); }
            set
            {
                var n = Near(1) ?? throw new ArgumentException("the last PVI has no grade out");
                Pvi.Owner.Database.TransactionManager.TopTransaction?.Track(n);
                Write(() => n.Elevation = Pvi.Elevation + value * (n.Station - Pvi.Station));
            }
        }
        protected double GradeChange => Math.Abs(GradeOut - GradeIn);
        public AeccProfileVerticalCurveType VerticalCurveType => GradeOut < GradeIn ? AeccProfileVerticalCurveType.aeccCrest : AeccProfileVerticalCurveType.aeccSag;

        public sealed class Parabolic : ComProfilePVI, AeccProfilePVICurveParabolic
        {
            internal Parabolic(ProfilePVI p) : base(p) { }
            public double CurveLength { get => Pvi.CurveLength; set => Write(() => Pvi.CurveLength = value); }
            public double K { get => CurveLength / (GradeChange * 100); set => CurveLength = value * GradeChange * 100; }
            /// <summary>The radius at the curve's middle: length over grade change.</summary>
            public double Radius => CurveLength / GradeChange;
        }

        public sealed class Circular : ComProfilePVI, AeccProfilePVICurveCircular
        {
            internal Circular(ProfilePVI p) : base(p) { }
            public double Radius { get => Pvi.Radius; set => Write(() => Pvi.Radius = value); }
            public double CurveLength { get => Pvi.Radius * GradeChange; set => Radius = value / GradeChange; }
        }

        public sealed class Asymmetric : ComProfilePVI, AeccProfilePVICurveAsymmetric
        {
            internal Asymmetric(ProfilePVI p) : base(p) { }
            public double VerticalLength1 { get => Pvi.Length1; set => Write(() => Pvi.Length1 = value); }
            public double VerticalLength2 { get => Pvi.Length2; set => Write(() => Pvi.Length2 = value); }
            /// <summary>Both lengths together; setting it keeps their ratio.</summary>
            public double CurveLength
            {
                get => Pvi.Length1 + Pvi.Length2;
                set { var t = CurveLength; Write(() => { Pvi.Length1 = t == 0 ? value / 2 : value * Pvi.Length1 / t; Pvi.Length2 = value - Pvi.Length1; }); }
            }
        }
    }

    /// <summary>The tangents and curves of a profile through automation.</summary>
    public sealed class ComProfileEntities : IEnumerable
    {
        private readonly ProfileEntityCollection items;
        internal ComProfileEntities(List<ProfileEntity> l) { items = new ProfileEntityCollection(l); }
        public int Count => items.Count;
        public int FirstEntity => items.FirstEntity;
        public int LastEntity => items.LastEntity;
        public object EntityAtId(int id) => items.EntityAtId(id);
        public object Item(int index) => items[index];
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }
}

namespace StandIn
{
    /// <summary>A kind of style of a drawing through automation, by position or name.</summary>
    public sealed class ComStyles<T> : ComList<T>, AeccProfileViewStyles, AeccProfileStyles, AeccAlignmentLabelStyleSets where T : StyleBase
    {
        internal ComStyles(Database db) : base(db.Live<T>(), s => s.Name) { }
        AeccAlignmentLabelStyleSet AeccAlignmentLabelStyleSets.this[object index] => (AeccAlignmentLabelStyleSet)Find(index);
    }
}
