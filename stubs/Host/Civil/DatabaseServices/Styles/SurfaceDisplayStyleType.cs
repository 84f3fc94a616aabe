// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.SurfaceDisplayStyleType, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public enum SurfaceDisplayStyleType
    {
        Boundary,
        Directions,
        Elevations,
        Gridded,
        MajorContour,
        MinorContour,
        Points,
        SlopeArrows,
        Slopes,
        Triangles,
        UserContours,
        Watersheds,
    }
}
