using System;

namespace Autodesk.Civil
{
    public enum GradeFormatType
    {
            Percent,
        Ratio,
    }
    public enum GraphDirectionType
    {
            Right_To_Left,
    }
    public enum SignType
    {
            SignNegativeParens,
        SignPlusNegative,
        SignPositiveParens,
    }
    public enum StyleConflictResolverType
    {
            Override,
    }
    public enum SuperelevationCrossSegmentType
    {
            LeftInLane,
        LeftInShoulder,
        LeftOutLane,
        LeftOutShoulder,
        RightInLane,
        RightInShoulder,
        RightOutLane,
        RightOutShoulder,
    }
    public enum ImperialToMetricConversionType
    {
            UsSurveyFoot,
    }
    public enum SurfaceExtractionSettingsType
    {
            Plan,
    }
}
