// Host stand-in: Autodesk.Civil.Settings.DrawingUnitType, part of the civil add-on.
using System;

namespace Autodesk.Civil.Settings
{
    public enum DrawingUnitType
    {
        Feet,
        Meters,
    }
}
