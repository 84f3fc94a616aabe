// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.ProfileViewBandItem, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class ProfileViewBandItem
    {
    }
}
