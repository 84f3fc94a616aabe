// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadLayers, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadLayers : System.Collections.IEnumerable
    {
        AcadLayer Add(string name);
        int Count { get; }
        /// <summary>The layer with a name; a missing one fails.</summary>
        AcadLayer Item(object index);
    }
}
