// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.LabelStyle, part of the civil add-on: a label style.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class LabelStyle : StyleBase
    {
    }
}
