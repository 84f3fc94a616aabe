// Host stand-in: Autodesk.Civil.SurfaceExtractionSettingsType, part of the civil add-on.
using System;

namespace Autodesk.Civil
{
    public enum SurfaceExtractionSettingsType
    {
        Plan,
    }
}
