// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadLayers, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadLayers : System.Collections.IEnumerable
    {
        AcadLayer Add(string tSymbolLayer);
        int Count { get; set; }
        AcadLayer this[string tSymbolLayer] { get; }
    }
}
