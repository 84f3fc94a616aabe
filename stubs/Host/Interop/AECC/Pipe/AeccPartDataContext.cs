// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccPartDataContext, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPartDataContext
    {
        object aeccDescription { get; set; }
        object aeccDiameter { get; set; }
        object aeccHeight { get; set; }
        object aeccMaterial { get; set; }
        object aeccPartFamilyId { get; set; }
        object aeccWidth { get; set; }
    }
}
