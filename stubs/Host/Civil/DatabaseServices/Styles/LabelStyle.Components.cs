// Host stand-in: the kind of a label style and its text components (Autodesk.Civil.DatabaseServices.Styles);
// the components are LabelStyleTextComponent objects the style owns.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    /// <summary>Stand-in only: which labels a label style is for (the style collection it is listed in).</summary>
    public enum LabelStyleKind { General, SurfaceSpotElevation, SurfaceSlope, SurfaceContour, Catchment, GeneralLine, GeneralCurve, AlignmentStationOffset, ProfileViewStationElevation, GeneralNote }

    public partial class LabelStyle
    {
        public LabelStyleKind Kind { get; set; }
        /// <summary>The ids of the style's text components, in order.</summary>
        internal List<ObjectId> TextComponentIds => IsNewObject ? new List<ObjectId>() : Database.OwnedBy(ObjectId).OfType<LabelStyleTextComponent>().Select(c => c.ObjectId).ToList();

        /// <summary>Copies the style with its components into another drawing; a style of the same name and kind there is replaced.</summary>
        public ObjectId ExportTo(Database target, Autodesk.Civil.StyleConflictResolverType resolver)
        {
            var old = target.Live<LabelStyle>().FirstOrDefault(x => string.Equals(x.Name, Name, StringComparison.OrdinalIgnoreCase) && x.Kind == Kind);
            if (old != null) { foreach (var c in target.OwnedBy(old.ObjectId)) c.Erase(); old.Erase(); }
            var id = target.AddObject(new LabelStyle { Name = Name, Kind = Kind }, ObjectId.Null);
            foreach (var c in Database.OwnedBy(ObjectId).OfType<LabelStyleTextComponent>())
            {
                var copy = (LabelStyleTextComponent)Activator.CreateInstance(c.GetType(), true);
                DrawingFile.Restore(copy, DrawingFile.Snapshot(c));
                target.AddObject(copy, id);
            }
            return id;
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
