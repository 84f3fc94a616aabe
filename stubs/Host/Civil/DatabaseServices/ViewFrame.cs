// Host stand-in: Autodesk.Civil.DatabaseServices.ViewFrame, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbViewFrame", "AECC_VIEWFRAME")]
    public partial class ViewFrame : Entity
    {
        public bool IsReferenceObject { get; set; }
        public string Name { get; set; }
    }
}
