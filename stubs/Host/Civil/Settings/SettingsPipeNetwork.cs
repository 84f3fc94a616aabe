// Host stand-in: Autodesk.Civil.Settings.SettingsPipeNetwork, part of the civil add-on.
using System;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsPipeNetwork
    {
        public object Grade { get; set; }
        public object NameFormat { get; set; }
    }
}
