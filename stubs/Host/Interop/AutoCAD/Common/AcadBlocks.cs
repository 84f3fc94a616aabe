// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadBlocks, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadBlocks : System.Collections.IEnumerable
    {
        Autodesk.AutoCAD.Interop.Common.AcadBlock Item(object index);
    }
}
