// Host stand-in: Autodesk.AutoCAD.Interop.AcadSelectionSets, part of the CAD host's COM automation (the rest of it
// is in InteropBase.cs).
using System;

namespace Autodesk.AutoCAD.Interop
{
    public partial interface AcadSelectionSets
    {
        object Item(object index);
        AcadSelectionSet Add(string name);
    }
}
