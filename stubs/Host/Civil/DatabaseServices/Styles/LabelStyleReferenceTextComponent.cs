// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.LabelStyleReferenceTextComponent, part of the civil add-on: a
// component of a label style that shows a value of another object, of the kind ReferenceTextObjectType names.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class LabelStyleReferenceTextComponent : LabelStyleComponent
    {
        public string ReferenceTextObjectType { get; set; } = "";
    }
}
