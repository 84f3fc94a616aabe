// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadBlock, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadBlock
    {
        double Count { get; set; }
        bool IsXRef { get; set; }
        object this[int i] { get; }
        string Name { get; set; }
    }
}
