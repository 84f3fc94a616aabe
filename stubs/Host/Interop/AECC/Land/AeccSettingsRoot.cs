// Host stand-in: Autodesk.AECC.Interop.Land.AeccSettingsRoot, part of the civil add-on's COM automation (the rest
// of it is in InteropBase.cs); served by Autodesk.Civil.Settings.SettingsRoot.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccSettingsRoot
    {
        /// <summary>PointSettings.CreationSettings.NextPointNumber.Value: the number of the next new point.</summary>
        object PointSettings { get; }
        /// <summary>PointCommandsSettings.CreatePointsSettings.PointIdentitySettings.NextPointNumber.Value: the same number.</summary>
        object PointCommandsSettings { get; }
    }
}
