// Host stand-in: Autodesk.Civil.SuperelevationCrossSegmentType, part of the civil add-on.
using System;

namespace Autodesk.Civil
{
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
}
