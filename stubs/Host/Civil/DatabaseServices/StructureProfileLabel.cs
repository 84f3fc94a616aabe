// Host stand-in: the label of a structure drawn in a profile view (FeatureId, a ProfileViewPart), part of the civil
// add-on. Its text (the components of its label style, one line each) hangs from LabelLocation; moving it drags the
// text, the anchor stays on the structure. The COM face (AeccStructureProfileLabel) is the same object.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Pipe;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbStructureProfileLabel", "AECC_STRUCTURE_PROFILE_LABEL")]
    public partial class StructureProfileLabel : Label, AeccStructureProfileLabel
    {
        private const double LineHeight = 2.5 * 1.667, CharWidth = 2.5 * 0.8;

        /// <summary>The text lines of the label.</summary>
        internal List<string> Lines => GetTextComponentIds().Cast<ObjectId>().Select(id => TextOf((Styles.LabelStyleTextComponent)id.Target)).DefaultIfEmpty(Name()).ToList();
        private string Name() => ((FeatureId.Target as ProfileViewPart)?.Name) ?? "";

        /// <summary>The text box: from LabelLocation (top left) down one line per text line.</summary>
        protected override IEnumerable<Point3d> Points()
        {
            var lines = Lines;
            yield return LabelLocation;
            yield return LabelLocation + new Vector3d(lines.Max(s => s.Length) * CharWidth, -lines.Count * LineHeight, 0);
        }
        public override void TransformBy(Matrix3d m) => LabelLocation = m.Transform(LabelLocation);

        public string LabelStyleName => StyleName;
        string AeccStructureProfileLabel.Layer { get => Layer; set => ComWrite(() => Layer = value); }
        void AeccStructureProfileLabel.GetBoundingBox(ref object minPoint, ref object maxPoint)
        {
            var e = GeometricExtents;
            minPoint = ComPoint(e.MinPoint); maxPoint = ComPoint(e.MaxPoint);
        }
        /// <summary>Moves the label's text by the vector from one point to another. The automation object opens and
        /// closes the label itself, so the move stays when a transaction that is open meanwhile is aborted.</summary>
        void AeccStructureProfileLabel.Move(object fromPoint, object toPoint)
        {
            TransformBy(Matrix3d.Displacement(ComPoint(toPoint) - ComPoint(fromPoint)));
            Database?.RaiseModified(this);
        }
    }
}
