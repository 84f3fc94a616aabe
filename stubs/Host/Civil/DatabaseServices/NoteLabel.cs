// Host stand-in: Autodesk.Civil.DatabaseServices.NoteLabel, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class NoteLabel : Label
    {
        public static Autodesk.AutoCAD.DatabaseServices.ObjectId Create(Autodesk.AutoCAD.Geometry.Point3d lblPt, Autodesk.AutoCAD.DatabaseServices.ObjectId genNoteLblStyleObjId, Autodesk.AutoCAD.DatabaseServices.ObjectId @null) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetTextComponentIds() { throw new NotImplementedException(); }
        public void SetTextComponentOverride(Autodesk.AutoCAD.DatabaseServices.ObjectId arg0, string lblOverride) { throw new NotImplementedException(); }
    }
}
