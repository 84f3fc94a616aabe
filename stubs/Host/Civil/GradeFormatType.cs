// Host stand-in: Autodesk.Civil.GradeFormatType, part of the civil add-on.
using System;

namespace Autodesk.Civil
{
    public enum GradeFormatType
    {
        Percent,
        Ratio,
    }
}
