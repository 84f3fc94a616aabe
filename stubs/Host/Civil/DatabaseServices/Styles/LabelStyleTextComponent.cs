// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.LabelStyleTextComponent, part of the civil add-on: a text
// component of a label style.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class LabelStyleTextComponent : LabelStyleComponent
    {
    }
}
