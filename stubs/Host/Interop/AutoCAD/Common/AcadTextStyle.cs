// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadTextStyle, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadTextStyle
    {
        string FontFile { get; set; }
        int Height { get; set; }
        int Width { get; set; }
    }
}
