// Host stand-in: Autodesk.AECC.Interop.Land.AeccCapitalizationType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccCapitalizationType
    {
        aeccCapitalizationLowerCase,
        aeccCapitalizationTitleCaps,
        aeccCapitalizationUpperCase,
    }
}
