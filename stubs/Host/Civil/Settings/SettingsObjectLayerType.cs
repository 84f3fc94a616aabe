// Host stand-in: Autodesk.Civil.Settings.SettingsObjectLayerType, part of the civil add-on.
using System;

namespace Autodesk.Civil.Settings
{
    public enum SettingsObjectLayerType
    {
    }
}
