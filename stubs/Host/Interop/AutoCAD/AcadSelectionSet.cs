// Host stand-in: Autodesk.AutoCAD.Interop.AcadSelectionSet, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop
{
    public partial interface AcadSelectionSet : System.Collections.IEnumerable
    {
        void AddItems(Autodesk.AutoCAD.Interop.Common.AcadEntity[] ents);
        double Count { get; set; }
        object this[int i] { get; }
        void Select(object acSelectionSetAll, object arg1, object arg2, short[] dxfCodes, object[] dxfData);
        void SelectOnScreen(short[] nT, object[] vD);
        void Delete();
        void Select(Autodesk.AutoCAD.Interop.Common.AcSelect arg0, short[] dxfCodes, object[] dxfData);
    }
}
