// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcExtendOption, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public enum AcExtendOption
    {
        acExtendNone,
    }
}
