// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.PressurePipeStyleCollection, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class PressurePipeStyleCollection : StyleCollectionBase
    {
        public Autodesk.AutoCAD.DatabaseServices.ObjectId Item(string styleName) { throw new NotImplementedException(); }
    }
}
