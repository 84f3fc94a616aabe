// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.ProfileViewStyle, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class ProfileViewStyle : StyleBase
    {
        public object GraphStyle { get; set; }
    }
}
