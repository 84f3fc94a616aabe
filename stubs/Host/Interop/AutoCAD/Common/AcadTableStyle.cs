// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadTableStyle, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadTableStyle
    {
        int BitFlags { get; set; }
        string Description { get; set; }
        object FlowDirection { get; set; }
        /// <summary>
        /// Cell margins are int in this stub, while the COM properties are doubles.
        /// </summary>
        int HorzCellMargin { get; set; }
        string Name { get; set; }
        void SetAlignment(int rowTypes, object cellAlignment);
        void SetTextStyle(int rowTypes, string name);
        int VertCellMargin { get; set; }
    }
}
