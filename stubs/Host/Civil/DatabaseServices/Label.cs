// Host stand-in: Autodesk.Civil.DatabaseServices.Label, part of the civil add-on: a label of a feature (FeatureId)
// drawn with a label style whose text components it may override. Exploding a label gives one text per component.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.DatabaseServices.Styles;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Label : Entity
    {
        public object AnchorInfo { get; set; }
        public ObjectId FeatureId { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId GetReferenceTextTarget(Autodesk.AutoCAD.DatabaseServices.ObjectId txt) { throw new NotImplementedException(); }
        public Point3d LabelLocation { get; set; }
        public double RotationAngle { get; set; }
        /// <summary>Persisted: the overridden text of components, by the component's handle.</summary>
        [Persisted] internal Dictionary<string, string> TextOverrides { get; set; } = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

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
        public string StyleName => (StyleId.Target as StyleBase)?.Name ?? "";

        /// <summary>The text a component shows: its override or its contents, with the property fields filled in.</summary>
        internal string TextOf(LabelStyleTextComponent c) => LabelText.Resolve(IsTextComponentOverriden(c.ObjectId) ? GetTextComponentOverride(c.ObjectId) : c.Contents, Field);
        /// <summary>The value of a property field (e.g. "Name" with its format codes) for this label's feature.</summary>
        internal virtual string Field(string name, LabelText.Format format) => null;

        internal override void ExplodeTo(DBObjectCollection result)
        {
            double h = 0;
            foreach (var id in GetTextComponentIds())
            {
                result.Add(new DBText { TextString = TextOf((LabelStyleTextComponent)id.Target), Position = LabelLocation + new Vector3d(0, -h, 0), Rotation = RotationAngle, Layer = Layer });
                h += 2.5 * 1.667;
            }
        }
    }

    /// <summary>Stand-in only: fills the property fields of label text, written &lt;[Property name(format codes)]&gt;.</summary>
    internal static class LabelText
    {
        /// <summary>Format codes: U unit, P precision, the rest (rounding, sign, capitalization) as given.</summary>
        internal sealed class Format
        {
            public string Unit = ""; public int? Precision;
            public Format(string codes)
            {
                foreach (var c in (codes ?? "").Split('|').Select(x => x.Trim()))
                {
                    if (c.StartsWith("U") && c.Length > 1) Unit = c.Substring(1);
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
