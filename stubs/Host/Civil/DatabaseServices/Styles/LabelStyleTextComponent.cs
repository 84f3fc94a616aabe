// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.LabelStyleTextComponent, part of the civil add-on; its
// members are in LabelStyle.Components.cs.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class LabelStyleTextComponent
    {
    }
}
