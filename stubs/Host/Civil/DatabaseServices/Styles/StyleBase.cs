// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.StyleBase, part of the civil add-on: a named style of
// the drawing.
using System;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class StyleBase : Autodesk.AutoCAD.DatabaseServices.DBObject
    {
        public string Name { get; set; } = "";
        /// <summary>Stand-in only: the style of a kind with a name (any case), or Nothing.</summary>
        internal static T Named<T>(Database db, string name) where T : StyleBase =>
            db == null || string.IsNullOrEmpty(name) ? null : db.Live<T>().FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
    }
}
