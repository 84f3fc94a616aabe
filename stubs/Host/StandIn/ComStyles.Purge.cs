// Host stand-in: the civil add-on's COM style collections that the purge of unused styles reads: alignment styles,
// alignment label styles by kind of label, parcel styles and parcel area label styles; the labels of an alignment.
// Each style is the model's own style object, so deleting it erases it from the drawing.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class LabelStyle : AeccLabelStyle
    {
        public void Delete() => Erase();
        /// <summary>
        /// In this stub, reading or setting LabelProperties or TextComponents throws
        /// NotImplementedException, whereas the add-on's label style returns its property and text
        /// component collections.
        /// </summary>
        object AeccLabelStyle.LabelProperties { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        object AeccLabelStyle.TextComponents { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
    }

    /// <summary>A named display style of parcels (a parcel names its style by StyleName).</summary>
    public partial class ParcelStyle : StyleBase, AeccParcelStyle
    {
        object AeccParcelStyle.Name { get => Name; set => Name = Convert.ToString(value); }
        public void Delete() => Erase();
    }
}

namespace StandIn
{
    public sealed partial class ComDatabase
    {
        private List<LabelStyle> LabelStyles(LabelStyleKind kind) => db.Live<LabelStyle>().Where(s => s.Kind == kind).ToList();
        AeccAlignmentStyles IAeccDatabase.AlignmentStyles() => new ComAlignmentStyles(db.Live<AlignmentStyle>());
        AeccAlignmentLabelStyles IAeccDatabase.AlignmentLabelStyles { get => new ComAlignmentLabelStyles(this); set => throw new NotSupportedException(); }
        AeccParcelLabelStyles IAeccDatabase.ParcelLabelStyles() => new ComParcelLabelStyles(this);
        AeccParcelStyles IAeccDatabase.ParcelStyles() => new ComParcelStyles(db.Live<ParcelStyle>());

        public sealed class ComAlignmentLabelStyles : AeccAlignmentLabelStyles
        {
            private readonly ComDatabase d;
            internal ComAlignmentLabelStyles(ComDatabase database) { d = database; }
            public object StationOffsetLabelStyles { get => new ComLabelStyleList(d.LabelStyles(LabelStyleKind.AlignmentStationOffset)); set => throw new NotSupportedException(); }
            public object CurveLabelStyles { get => new ComLabelStyleList(d.LabelStyles(LabelStyleKind.AlignmentCurve)); set => throw new NotSupportedException(); }
            public object SpiralLabelStyles { get => new ComLabelStyleList(d.LabelStyles(LabelStyleKind.AlignmentSpiral)); set => throw new NotSupportedException(); }
            public object LineLabelStyles { get => new ComLabelStyleList(d.LabelStyles(LabelStyleKind.AlignmentLine)); set => throw new NotSupportedException(); }
            public object TangentIntersectionLabelStyles { get => new ComLabelStyleList(d.LabelStyles(LabelStyleKind.AlignmentTangentIntersection)); set => throw new NotSupportedException(); }
        }

        public sealed class ComParcelLabelStyles : AeccParcelLabelStyles
        {
            private readonly ComDatabase d;
            internal ComParcelLabelStyles(ComDatabase database) { d = database; }
            public object AreaLabelStyles { get => new ComLabelStyleList(d.LabelStyles(LabelStyleKind.ParcelArea)); set => throw new NotSupportedException(); }
        }
    }

    /// <summary>The label styles of one kind of label, by position or name.</summary>
    public sealed class ComLabelStyleList : ComList<AeccLabelStyle>
    {
        internal ComLabelStyleList(IEnumerable<LabelStyle> l) : base(l, s => s.Name) { }
        public AeccLabelStyle this[object index] => Find(index);
    }

    public sealed class ComAlignmentStyles : ComList<AeccAlignmentStyle>, AeccAlignmentStyles
    {
        internal ComAlignmentStyles(IEnumerable<AlignmentStyle> l) : base(l, s => s.Name) { }
        double AeccAlignmentStyles.Count { get => Count; set => throw new NotSupportedException(); }
        public AeccAlignmentStyle this[int i] => Find(i);
    }

    public sealed class ComParcelStyles : ComList<AeccParcelStyle>, AeccParcelStyles
    {
        internal ComParcelStyles(IEnumerable<ParcelStyle> l) : base(l, s => Convert.ToString(s.Name)) { }
        double AeccParcelStyles.Count { get => Count; set => throw new NotSupportedException(); }
        public AeccParcelStyle this[int i] => Find(i);
    }

    /// <summary>The labels of an alignment.</summary>
    public sealed class ComAlignmentLabels : ComList<ComAlignmentLabel>, AeccAlignmentLabels
    {
        internal ComAlignmentLabels(IEnumerable<Label> l) : base(l.Select(x => new ComAlignmentLabel(x))) { }
        double AeccAlignmentLabels.Count { get => Count; set => throw new NotSupportedException(); }
        public object this[int i] => Find(i);
    }

    /// <summary>An alignment label's COM face: its class name follows the kind of its style, and its style.</summary>
    public sealed class ComAlignmentLabel
    {
        private readonly Label label;
        internal ComAlignmentLabel(Label l) { label = l; }
        public object LabelStyle => label.StyleId.Target as LabelStyle;
        /// <summary>
        /// The name is taken from the kind of the label's style, falling back to the label's class
        /// name, instead of from the label object's own class as in the add-on, so a label whose
        /// style has another kind reports that kind's class name.
        /// </summary>
        public string ObjectName
        {
            get
            {
                switch ((label.StyleId.Target as LabelStyle)?.Kind)
                {
                    case LabelStyleKind.AlignmentStationOffset: return "AeccDbStaOffsetLabel";
                    case LabelStyleKind.AlignmentCurve: return "AeccDbAlignmentCurveLabel";
                    case LabelStyleKind.AlignmentSpiral: return "AeccDbAlignmentSpiralLabel";
                    case LabelStyleKind.AlignmentLine: return "AeccDbAlignmentTangentLabel";
                    case LabelStyleKind.AlignmentTangentIntersection: return "AeccDbAlignmentPILabel";
                    default: return label.GetRXClass().Name;
                }
            }
        }
    }
}
