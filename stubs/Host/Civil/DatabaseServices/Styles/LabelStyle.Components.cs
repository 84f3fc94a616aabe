// Host stand-in: the text components of a civil label style (Autodesk.Civil.DatabaseServices.Styles): the
// LabelStyleTextComponent and LabelStyleReferenceTextComponent objects the style owns, in handle order. A reference
// component shows a value of another object (ReferenceTextObjectType, e.g. "Profile") that each label names.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class LabelStyle
    {
        /// <summary>Stand-in only: the kind of label the style is for, e.g. "GeneralCurve", "GeneralLine", "AlignmentStationOffset".</summary>
        public string Category { get; set; } = "";
        /// <summary>The components, in order.</summary>
        internal List<LabelStyleComponent> Components => Database.OwnedBy(ObjectId).OfType<LabelStyleComponent>().ToList();
        internal ObjectIdCollection GetComponentIds() => new ObjectIdCollection(Components.Select(c => c.ObjectId).ToArray());

        /// <summary>Copies the style with its components into another drawing; a style of the same name and category there is replaced (Override).</summary>
        public ObjectId ExportTo(Database target, Autodesk.Civil.StyleConflictResolverType resolver)
        {
            var old = target.Live<LabelStyle>().FirstOrDefault(x => string.Equals(x.Name, Name, StringComparison.OrdinalIgnoreCase) && string.Equals(x.Category, Category, StringComparison.OrdinalIgnoreCase));
            if (old != null) { foreach (var c in old.Components) c.Erase(); old.Erase(); }
            var copy = new LabelStyle { Name = Name, Category = Category };
            var id = target.AddObject(copy, ObjectId.Null);
            foreach (var c in Components)
            {
                var cc = (LabelStyleComponent)Activator.CreateInstance(c.GetType(), true);
                DrawingFile.Restore(cc, DrawingFile.Snapshot(c));
                target.AddObject(cc, id);
            }
            return id;
        }
    }

    /// <summary>Stand-in only: a component of a label style: its name (General.Name) and contents (Text.Contents.Value).</summary>
    [OwnedBy(typeof(LabelStyle))]
    public abstract partial class LabelStyleComponent : DBObject
    {
        public string Name { get; set; } = "";
        public string Contents { get; set; } = "";
        public object General => new GeneralValues(this);
        public object Text => new TextValues(this);

        public sealed class GeneralValues
        {
            private readonly LabelStyleComponent c;
            internal GeneralValues(LabelStyleComponent component) { c = component; }
            public string Name { get => c.Name; set => c.Name = value; }
            public string ReferenceTextObjectType => (c as LabelStyleReferenceTextComponent)?.ReferenceTextObjectType ?? "";
        }

        public sealed class TextValues
        {
            private readonly LabelStyleComponent c;
            internal TextValues(LabelStyleComponent component) { c = component; }
            public Setting Contents => new Setting(c);
        }

        public sealed class Setting
        {
            private readonly LabelStyleComponent c;
            internal Setting(LabelStyleComponent component) { c = component; }
            public string Value { get => c.Contents; set => c.Contents = value; }
        }
    }
}
