// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccSweptShape, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public enum AeccSweptShape
    {
        aeccBox,
        eShapeBox,
    }
}
