// Host stand-in: Autodesk.Civil.ImperialToMetricConversionType, part of the civil add-on.
using System;

namespace Autodesk.Civil
{
    public enum ImperialToMetricConversionType
    {
        UsSurveyFoot,
    }
}
