// Host stand-in: Autodesk.Civil.DatabaseServices.Label, part of the civil add-on: a label of a feature, anchored at
// AnchorLocation and drawn at LabelLocation, showing the text components of its style (StyleId). A component's text
// can be overridden per label (TextOverrides, by component name); a reference component names its target object
// per label (ReferenceTargets). Fields "<[Station Value]>", "<[Offset Value]>" (on the feature's alignment) and
// "<[Profile Elevation]>" (of a reference component's profile) show the values at the anchor.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.DatabaseServices.Styles;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbLabel", "AECC_LABEL")]
    public partial class Label : Entity
    {
        public ObjectId FeatureId { get; set; }
        public Point3d AnchorLocation { get; set; }
        public Point3d LabelLocation { get; set; }
        public bool Dragged { get; set; }
        public double RotationAngle { get; set; }
        public bool CanRotate { get; set; } = true;
        public Dictionary<string, string> TextOverrides { get; set; } = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        public Dictionary<string, ObjectId> ReferenceTargets { get; set; } = new Dictionary<string, ObjectId>(StringComparer.OrdinalIgnoreCase);

        public AnchorInfo AnchorInfo => new AnchorInfo(AnchorLocation);
        /// <summary>The components of the label's style.</summary>
        public ObjectIdCollection GetTextComponentIds() => (StyleId.Target as LabelStyle)?.GetComponentIds() ?? new ObjectIdCollection();
        public bool IsTextComponentOverriden(ObjectId componentId) => TextOverrides.ContainsKey(LabelText.NameOf(componentId));
        public string GetTextComponentOverride(ObjectId componentId) => TextOverrides.TryGetValue(LabelText.NameOf(componentId), out var t) ? t : "";
        public void SetTextComponentOverride(ObjectId componentId, string text) => TextOverrides[LabelText.NameOf(componentId)] = text ?? "";
        public ObjectId GetReferenceTextTarget(ObjectId componentId) => ReferenceTargets.TryGetValue(LabelText.NameOf(componentId), out var id) ? id : ObjectId.Null;

        /// <summary>Pieces of text, one per component, showing its (overridden) text with the fields filled in.</summary>
        public override void Explode(DBObjectCollection pieces)
        {
            int i = 0;
            foreach (var c in (StyleId.Target as LabelStyle)?.Components ?? new List<LabelStyleComponent>())
            {
                var text = TextOverrides.TryGetValue(c.Name, out var o) ? o : c.Contents;
                var at = LabelLocation + new Vector3d(0, -3.75 * i++, 0).TransformBy(Matrix3d.Rotation(RotationAngle, Vector3d.ZAxis, Point3d.Origin));
                pieces.Add(new DBText { TextString = LabelText.Fill(text, Database, FeatureId, AnchorLocation, GetReferenceTextTarget(c.ObjectId)), Position = at, Rotation = RotationAngle, Height = 2.5, Layer = Layer });
            }
        }

        protected override IEnumerable<Point3d> Points() { yield return AnchorLocation; yield return LabelLocation; }
        public override void TransformBy(Matrix3d m) { AnchorLocation = m.Transform(AnchorLocation); LabelLocation = m.Transform(LabelLocation); }
    }

    /// <summary>Where a label is anchored.</summary>
    public sealed class AnchorInfo
    {
        internal AnchorInfo(Point3d location) { Location = location; }
        public Point3d Location { get; }
    }

    /// <summary>Stand-in only: the fields of label text.</summary>
    internal static class LabelText
    {
        internal static string NameOf(ObjectId componentId) => (componentId.Target as LabelStyleComponent)?.Name ?? throw new ArgumentException("the id is not a label style component's");

        /// <summary>The text with its station, offset and profile elevation fields filled in; other fields stay as they are.</summary>
        internal static string Fill(string text, Database db, ObjectId featureId, Point3d anchor, ObjectId reference)
        {
            return Regex.Replace(text ?? "", @"<\[([^\(\]]+)(\([^\)]*\))?\]>", m =>
            {
                var name = m.Groups[1].Value.Trim();
                var al = featureId.Target as Alignment ?? (featureId.Target as Profile)?.AlignmentId.Target as Alignment ?? (reference.Target as Profile)?.AlignmentId.Target as Alignment;
                double sta = 0, off = 0;
                bool on = false;
                if (al != null) { try { al.StationOffset(anchor.X, anchor.Y, ref sta, ref off); on = true; } catch (ArgumentException) { } }
                string F(double v) => v.ToString("0.00", CultureInfo.InvariantCulture);
                switch (name.ToLowerInvariant())
                {
                    case "station value": return on ? al.GetStationStringWithEquations(sta) : "???";
                    case "offset value": return on ? F(off) : "???";
                    case "profile elevation":
                        var p = reference.Target as Profile ?? featureId.Target as Profile;
                        if (p == null || !on) return "???";
                        try { return F(p.ElevationAt(sta)); } catch (ArgumentException) { return "???"; }
                    default: return m.Value;
                }
            });
        }
    }
}
