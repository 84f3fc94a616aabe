// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadLayer, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadLayer
    {
        string Name { get; set; }
    }
}
