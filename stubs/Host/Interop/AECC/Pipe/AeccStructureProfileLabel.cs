// Host stand-in: Autodesk.AECC.Interop.Pipe.AeccStructureProfileLabel, part of the civil add-on's COM automation: a
// structure's label in a profile view; served by Autodesk.Civil.DatabaseServices.StructureProfileLabel.
using System;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccStructureProfileLabel
    {
        void GetBoundingBox(ref object minPoint, ref object maxPoint);
        string Layer { get; set; }
        void Move(object fromPoint, object toPoint);
    }
}
