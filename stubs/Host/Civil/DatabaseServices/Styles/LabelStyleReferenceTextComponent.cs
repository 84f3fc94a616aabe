// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.LabelStyleReferenceTextComponent, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class LabelStyleReferenceTextComponent
    {
        public object General { get; set; }
    }
}
