// Host stand-in: Autodesk.Civil.DatabaseServices.Network, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbNetwork", "AECC_NETWORK")]
    public partial class Network : Entity
    {
        public void AddLinePipe(Autodesk.AutoCAD.DatabaseServices.ObjectId pipeFamilyId, Autodesk.AutoCAD.DatabaseServices.ObjectId pipeSizeId, Autodesk.AutoCAD.Geometry.LineSegment3d lineSegment, Autodesk.AutoCAD.DatabaseServices.ObjectId pipeObjId, bool arg4) { throw new NotImplementedException(); }
        public static Autodesk.AutoCAD.DatabaseServices.ObjectId Create(object activeDocument, string networkName) { throw new NotImplementedException(); }
        public System.Collections.Generic.IEnumerable<Autodesk.AutoCAD.DatabaseServices.ObjectId> GetStructureIds() { throw new NotImplementedException(); }
        public bool IsReferenceObject { get; set; }
        public string Name { get; set; }
        public string StructureNameTemplate { get; set; }
    }
}
