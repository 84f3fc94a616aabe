// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.StyleBase, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class StyleBase : Autodesk.AutoCAD.DatabaseServices.DBObject
    {
        public object Name { get; set; }
    }
}
