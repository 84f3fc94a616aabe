// Host stand-in: Autodesk.Civil.ImperialToMetricConversionType, part of the civil add-on (the two copies of the
// map-import model name the US survey foot in two ways: one value).
using System;

namespace Autodesk.Civil
{
    public enum ImperialToMetricConversionType
    {
        UsSurveyFoot,
        UsSurvey = UsSurveyFoot,
    }
}
