// Host stand-in: Autodesk.Civil.DatabaseServices.PartContextType, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public enum PartContextType
    {
        PipeInnerDiameter,
        PipeInnerHeight,
        PipeInnerWidth,
        StructInnerDiameter,
        StructInnerLength,
        StructInnerWidth,
    }
}
