// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.LabelStyleReferenceTextComponent, part of the civil add-on: a
// text component of a label style that shows a value of another object, of the kind ReferenceTextObjectType names
// (e.g. "Profile"); each label names its object (Label.GetReferenceTextTarget).
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class LabelStyleReferenceTextComponent : LabelStyleTextComponent
    {
        public string ReferenceTextObjectType { get; set; } = "";
    }
}
