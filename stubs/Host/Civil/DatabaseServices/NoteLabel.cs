// Host stand-in: Autodesk.Civil.DatabaseServices.NoteLabel, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class NoteLabel : Label
    {
        public static Autodesk.AutoCAD.DatabaseServices.ObjectId Create(Autodesk.AutoCAD.Geometry.Point3d lblPt, Autodesk.AutoCAD.DatabaseServices.ObjectId genNoteLblStyleObjId, Autodesk.AutoCAD.DatabaseServices.ObjectId @null) { throw new NotImplementedException(); }
    }
}
