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
