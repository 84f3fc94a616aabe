// Host stand-in: Autodesk.AutoCAD.Interop.AcadSelectionSets, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop
{
    public partial interface AcadSelectionSets : System.Collections.IEnumerable
    {
        Autodesk.AutoCAD.Interop.AcadSelectionSet Add(string name);
        int Count { get; }
        /// <summary>A set by name or position.</summary>
        Autodesk.AutoCAD.Interop.AcadSelectionSet this[object index] { get; }
    }
}
