// Host stand-in: Autodesk.Civil.DatabaseServices.Label, part of the civil add-on: a label of a feature (FeatureId),
// anchored at AnchorLocation and drawn at LabelLocation with a label style whose text components it may override.
// A reference text component shows a value of another object, which each label names (ReferenceTargets, by the
// component's handle). Exploding a label gives one text per component.
using System;
using System.Collections.Generic;
using System.Linq;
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
        public double RotationAngle { get; set; }
        /// <summary>Persisted: the overridden text of components, by the component's handle.</summary>
        [Persisted] internal Dictionary<string, string> TextOverrides { get; set; } = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        /// <summary>Persisted: the object each reference text component refers to, by the component's handle.</summary>
        [Persisted] internal Dictionary<string, ObjectId> ReferenceTargets { get; set; } = new Dictionary<string, ObjectId>(StringComparer.OrdinalIgnoreCase);

        /// <summary>Where the label is anchored on its feature.</summary>
        public AnchorInfo AnchorInfo => new AnchorInfo(AnchorPoint);
        internal virtual Point3d AnchorPoint => AnchorLocation;
        public ObjectId GetReferenceTextTarget(ObjectId componentId) => ReferenceTargets.TryGetValue(componentId.Handle.ToString(), out var id) ? id : ObjectId.Null;

        /// <summary>The text components of the label's style.</summary>
        public ObjectIdCollection GetTextComponentIds() => new ObjectIdCollection(((StyleId.Target as LabelStyle)?.TextComponentIds ?? new List<ObjectId>()).ToArray());
        public bool IsTextComponentOverriden(ObjectId componentId) => TextOverrides.ContainsKey(componentId.Handle.ToString());
        /// <summary>The override of a component, or "" when it has none.</summary>
        public string GetTextComponentOverride(ObjectId componentId) => TextOverrides.TryGetValue(componentId.Handle.ToString(), out var s) ? s : "";
        /// <summary>Overrides a component's text; an empty text removes the override.</summary>
        public void SetTextComponentOverride(ObjectId componentId, string text)
        {
            if (!GetTextComponentIds().Contains(componentId)) throw new Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "the component is not one of the label's style");
            Database?.TransactionManager.NoteOpenForWrite(this);
            if (string.IsNullOrEmpty(text)) TextOverrides.Remove(componentId.Handle.ToString()); else TextOverrides[componentId.Handle.ToString()] = text;
        }
        /// <summary>Removes a component's override, so it shows its style's contents again.</summary>
        public void ResetTextComponentOverride(ObjectId componentId) => SetTextComponentOverride(componentId, "");
        public string StyleName => (StyleId.Target as StyleBase)?.Name ?? "";

        /// <summary>The text a component shows: its override or its contents, with the property fields filled in.</summary>
        internal string TextOf(LabelStyleTextComponent c) => LabelText.Resolve(IsTextComponentOverriden(c.ObjectId) ? GetTextComponentOverride(c.ObjectId) : c.Contents, Field);
        /// <summary>
        /// The value of a property field for this label's feature: on an alignment (or a profile's alignment),
        /// "Station Value" and "Offset Value" at the anchor; other fields have no value here.
        /// </summary>
        internal virtual string Field(string name, LabelText.Format format)
        {
            var al = FeatureId.Target as Alignment ?? (FeatureId.Target as Profile)?.AlignmentId.Target as Alignment;
            if (al == null) return null;
            double sta = 0, off = 0;
            try { al.StationOffset(AnchorPoint.X, AnchorPoint.Y, ref sta, ref off); } catch (ArgumentException) { return null; }
            switch (name.ToLowerInvariant())
            {
                case "station value": return al.GetStationStringWithEquations(sta);
                case "offset value": return format.Number(off);
                default: return null;
            }
        }

        internal override void ExplodeTo(DBObjectCollection result)
        {
            double h = 0;
            foreach (var id in GetTextComponentIds())
            {
                var at = LabelLocation + new Vector3d(0, -h, 0).TransformBy(Matrix3d.Rotation(RotationAngle, Vector3d.ZAxis, Point3d.Origin));
                result.Add(new DBText { TextString = TextOf((LabelStyleTextComponent)id.Target), Position = at, Rotation = RotationAngle, Layer = Layer });
                h += 2.5 * 1.667;
            }
        }
        protected override IEnumerable<Point3d> Points() { yield return AnchorPoint; yield return LabelLocation; }
    }

    /// <summary>Where a label is anchored.</summary>
    public sealed class AnchorInfo
    {
        internal AnchorInfo(Point3d location) { Location = location; }
        public Point3d Location { get; }
    }

    /// <summary>Stand-in only: fills the property fields of label text, written &lt;[Property name(format codes)]&gt;.</summary>
    internal static class LabelText
    {
        /// <summary>Format codes: the first U code is the unit, P the precision; the rest (rounding, sign, capitalization) are kept as given.</summary>
        internal sealed class Format
        {
            public string Unit = ""; public int? Precision;
            public Format(string codes)
            {
                foreach (var c in (codes ?? "").Split('|').Select(x => x.Trim()))
                {
                    if (c.StartsWith("U") && c.Length > 1 && Unit.Length == 0) Unit = c.Substring(1);
                    else if (c.StartsWith("P") && int.TryParse(c.Substring(1), out var p)) Precision = p;
                }
            }
            public string Number(double v) => Precision == null ? v.ToString(System.Globalization.CultureInfo.InvariantCulture) : v.ToString("F" + Precision.Value, System.Globalization.CultureInfo.InvariantCulture);
        }

        private static readonly System.Text.RegularExpressions.Regex field = new System.Text.RegularExpressions.Regex(@"<\[(?<name>[^\(\]]+)(\((?<codes>[^\)]*)\))?\]>");
        /// <summary>Replaces each field by its value; a property the feature does not have shows as ???.</summary>
        internal static string Resolve(string text, Func<string, Format, string> value) =>
            field.Replace(text ?? "", m => value(m.Groups["name"].Value.Trim(), new Format(m.Groups["codes"].Value)) ?? "???");
    }
}
