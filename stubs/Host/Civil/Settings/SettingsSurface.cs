// Host stand-in: Autodesk.Civil.Settings.SettingsSurface, part of the civil add-on.
using System;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsSurface
    {
        public object Styles { get; set; }
    }
}
