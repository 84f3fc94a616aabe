// Host stand-in: Autodesk.AECC.Interop.Land.AeccFormatType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccFormatType
    {
        aeccFormatDecimal,
        aeccFormatDecimalDegreeMinuteSecond,
        aeccFormatDegreeMinuteSecond,
        aeccFormatDegreeMinuteSecondSpaced,
    }
}
