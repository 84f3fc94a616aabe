// Host stand-in: the kind of a label style and its text components (Autodesk.Civil.DatabaseServices.Styles);
// the components are LabelStyleTextComponent objects the style owns.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    /// <summary>Stand-in only: which labels a label style is for (the style collection it is listed in).</summary>
    public enum LabelStyleKind { General, SurfaceSpotElevation, SurfaceSlope, SurfaceContour, Catchment, GeneralLine, GeneralCurve, AlignmentStationOffset, GeneralNote, ProfileViewStationElevation, AlignmentCurve, AlignmentSpiral, AlignmentLine, AlignmentTangentIntersection, ParcelArea }

    public partial class LabelStyle
    {
        public LabelStyleKind Kind { get; set; }
        /// <summary>The ids of the style's text components, in order.</summary>
        internal List<ObjectId> TextComponentIds => IsNewObject ? new List<ObjectId>() : Database.OwnedBy(ObjectId).OfType<LabelStyleTextComponent>().Select(c => c.ObjectId).ToList();

        /// <summary>
        /// Copies the style with its text components into another drawing. A style of the same name and kind there is
        /// given this style's components (Override) or kept as it is.
        /// </summary>
        public ObjectId ExportTo(Database target, StyleConflictResolverType resolver)
        {
            var same = target.Live<LabelStyle>().FirstOrDefault(s => s.Kind == Kind && string.Equals(s.Name, Name, StringComparison.OrdinalIgnoreCase));
            if (same != null && resolver != StyleConflictResolverType.Override) return same.ObjectId;
            if (same == null) { same = new LabelStyle { Name = Name, Kind = Kind }; target.AddObject(same, ObjectId.Null); }
            foreach (var c in target.OwnedBy(same.ObjectId).OfType<LabelStyleTextComponent>()) c.Erase();
            foreach (LabelStyleTextComponent c in TextComponentIds.Select(id => id.Target))
            {
                var copy = new LabelStyleTextComponent();
                DrawingFile.Restore(copy, DrawingFile.Snapshot(c));
                target.AddObject(copy, same.ObjectId);
            }
            return same.ObjectId;
        }
    }

    /// <summary>A text component of a label style: its name and contents (text with property fields such as &lt;[Name(CP)]&gt;).</summary>
    [OwnedBy(typeof(LabelStyle))]
    public partial class LabelStyleTextComponent : DBObject
    {
        public string Name { get; set; } = "";
        public string Contents { get; set; } = "";
        public TextPart Text => new TextPart(this);
        public GeneralPart General => new GeneralPart(this);

        public sealed class TextPart
        {
            private readonly LabelStyleTextComponent c;
            internal TextPart(LabelStyleTextComponent component) { c = component; }
            public ContentsValue Contents => new ContentsValue(c);
        }
        public sealed class ContentsValue
        {
            private readonly LabelStyleTextComponent c;
            internal ContentsValue(LabelStyleTextComponent component) { c = component; }
            public string Value { get => c.Contents; set => c.Contents = value ?? ""; }
        }
        public sealed class GeneralPart
        {
            private readonly LabelStyleTextComponent c;
            internal GeneralPart(LabelStyleTextComponent component) { c = component; }
            public string Name { get => c.Name; set => c.Name = value ?? ""; }
            /// <summary>The kind of object a reference text component refers to ("" for plain text).</summary>
            public string ReferenceTextObjectType => (c as LabelStyleReferenceTextComponent)?.ReferenceTextObjectType ?? "";
        }
    }
}
