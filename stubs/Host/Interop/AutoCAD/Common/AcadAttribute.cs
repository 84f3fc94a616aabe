// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadAttribute, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadAttribute
    {
        string TagString { get; set; }
    }
}
