// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.StyleBase.ExportTo, part of the civil add-on: copies a style
// into another drawing; a style of the same kind and name there is overwritten (Override) or kept.
using System;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class StyleBase
    {
        public void ExportTo(Database target, StyleConflictResolverType resolver)
        {
            var same = target.Live<StyleBase>().FirstOrDefault(s => s.GetType() == GetType() && string.Equals(s.Name, Name, StringComparison.OrdinalIgnoreCase));
            if (same != null && resolver != StyleConflictResolverType.Override) return;
            var copy = same ?? (StyleBase)Activator.CreateInstance(GetType(), true);
            var owner = copy.OwnerId;
            DrawingFile.Restore(copy, DrawingFile.Snapshot(this));
            copy.OwnerId = owner;
            if (same == null) target.AddObject(copy, ObjectId.Null);
        }
    }
}
