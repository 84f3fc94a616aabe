// Host stand-in: Autodesk.Civil.Settings.SettingsDrawing, part of the civil add-on.
using System;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsDrawing
    {
        public object ObjectLayerSettings { get; set; }
    }
}
