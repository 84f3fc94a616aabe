// Host stand-in: Autodesk.AutoCAD.Interop.AcadSelectionSet, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop
{
    public partial interface AcadSelectionSet : System.Collections.IEnumerable
    {
        void AddItems(Autodesk.AutoCAD.Interop.Common.AcadEntity[] ents);
        int Count { get; }
        void Delete();
        Autodesk.AutoCAD.Interop.Common.AcadEntity this[int i] { get; }
        string Name { get; }
        /// <summary>Selects by mode (here: all of the drawing) and a filter of DXF group codes and values.</summary>
        void Select(Autodesk.AutoCAD.Interop.Common.AcSelect mode, object point1 = null, object point2 = null, object filterType = null, object filterData = null);
        void SelectOnScreen(object filterType = null, object filterData = null);
    }
}
