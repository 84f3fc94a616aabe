// Host stand-in: Autodesk.Civil.GraphDirectionType, part of the civil add-on.
using System;

namespace Autodesk.Civil
{
    public enum GraphDirectionType
    {
        Right_To_Left,
    }
}
