// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.PipeStyle and StructureStyle, part of the civil add-on: the
// named display styles of pipes and structures (COM AeccPipeStyle, AeccStructureStyle), and the drawing's style
// collections (CivilDocument.Styles). A drawing without pipe or structure styles gets a "Standard" one of each.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Pipe;
using Autodesk.AutoCAD.DatabaseServices;
using StandIn;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class PipeStyle : StyleBase, AeccPipeStyle
    {
        string AeccPipeStyle.Name { get => Name; set => Name = value; }
        void AeccPipeStyle.Delete() => PartStyles.Delete(this);
    }

    public partial class StructureStyle : StyleBase, AeccStructureStyle
    {
        string AeccStructureStyle.Name { get => Name; set => Name = value; }
        void AeccStructureStyle.Delete() => PartStyles.Delete(this);
    }

    public sealed partial class StylesRoot
    {
        public StyleCollectionBase PipeStyles => new StyleCollectionBase(() => PartStyles.All<PipeStyle>(db).Cast<StyleBase>().ToList());
        public StyleCollectionBase StructureStyles => new StyleCollectionBase(() => PartStyles.All<StructureStyle>(db).Cast<StyleBase>().ToList());
        public PartsListCollection PartsListSet => new PartsListCollection(db);
    }
}

namespace StandIn
{
    using Autodesk.Civil.DatabaseServices.Styles;

    internal static class PartStyles
    {
        /// <summary>The drawing's styles of a kind; a "Standard" one is made when there is none.</summary>
        internal static List<T> All<T>(Database db) where T : StyleBase, new()
        {
            var l = db.Live<T>().ToList();
            if (l.Count > 0) return l;
            var s = new T { Name = "Standard" };
            db.AddObject(s, ObjectId.Null);
            return new List<T> { s };
        }
        /// <summary>A style that a part uses cannot be deleted.</summary>
        internal static void Delete(StyleBase s)
        {
            if (s.Database.Live<Autodesk.Civil.DatabaseServices.Part>().Any(p => p.StyleId == s.ObjectId)) throw new InvalidOperationException("the style " + s.Name + " is in use");
            s.Erase();
        }
    }

    public sealed class ComPipeStyles : ComList<AeccPipeStyle>, AeccPipeStyles
    {
        public ComPipeStyles(IEnumerable<AeccPipeStyle> l) : base(l, s => s.Name) { }
        double AeccPipeStyles.Count => Count;
        public AeccPipeStyle Item(object i) => Find(i);
    }

    public sealed class ComStructureStyles : ComList<AeccStructureStyle>, AeccStructureStyles
    {
        public ComStructureStyles(IEnumerable<AeccStructureStyle> l) : base(l, s => s.Name) { }
        double AeccStructureStyles.Count => Count;
        public AeccStructureStyle Item(object i) => Find(i);
    }
}
