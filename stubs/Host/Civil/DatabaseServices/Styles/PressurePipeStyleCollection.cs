// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.PressurePipeStyleCollection and PressurePipeStyle, part of the
// civil add-on: the drawing's pressure pipe styles (CivilDocument.Styles.GetPressurePipeStyles()).
using System;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class PressurePipeStyle : StyleBase { }

    public partial class PressurePipeStyleCollection : StyleCollectionBase
    {
        internal PressurePipeStyleCollection(Database db) : base(() => db.Live<PressurePipeStyle>().Cast<StyleBase>().ToList()) { }
        /// <summary>The style of a name (any case); a missing name fails.</summary>
        public ObjectId Item(string styleName) => this[styleName];
    }

    public sealed partial class StylesRoot
    {
        public PressurePipeStyleCollection GetPressurePipeStyles() => new PressurePipeStyleCollection(db);
    }
}
