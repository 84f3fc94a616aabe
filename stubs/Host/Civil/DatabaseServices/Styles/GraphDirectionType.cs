// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.GraphDirectionType, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public enum GraphDirectionType
    {
        Right_To_Left,
    }
}
