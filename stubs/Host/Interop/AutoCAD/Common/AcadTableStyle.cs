// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadTableStyle, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadTableStyle
    {
        int BitFlags { get; set; }
        string Description { get; set; }
        object FlowDirection { get; set; }
        int HorzCellMargin { get; set; }
        string Name { get; set; }
        void SetAlignment(int arg0, object acMiddleCenter);
        void SetTextStyle(int arg0, string arg1);
        int VertCellMargin { get; set; }
    }
}
