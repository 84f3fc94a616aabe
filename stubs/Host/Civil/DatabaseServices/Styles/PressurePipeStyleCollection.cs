// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.PressurePipeStyleCollection, part of the civil add-on: the
// drawing's pressure pipe styles.
using System;
using System.Collections.Generic;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class PressurePipeStyleCollection : StyleCollectionBase
    {
        internal PressurePipeStyleCollection(Func<List<StyleBase>> list) : base(list) { }
        /// <summary>The style of a name (any case); a missing name fails.</summary>
        public Autodesk.AutoCAD.DatabaseServices.ObjectId Item(string styleName) => this[styleName];
    }
}
