// Host stand-in: Autodesk.AECC.Interop.Pipe.SizeFilterValueContextType, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public enum SizeFilterValueContextType
    {
    }
}
