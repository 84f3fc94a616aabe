// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.GraphDirectionType, part of the civil add-on: the direction
// stations run across a profile view (same values as the COM AeccGraphDirectionType).
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public enum GraphDirectionType
    {
        Left_To_Right = 0,
        Right_To_Left = 1,
    }
}
