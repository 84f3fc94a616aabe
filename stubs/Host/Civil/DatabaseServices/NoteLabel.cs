// Host stand-in: Autodesk.Civil.DatabaseServices.NoteLabel, part of the civil add-on: a general note label placed at
// a point of the current space, showing its style's text components.
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class NoteLabel : Label
    {
        /// <summary>A note label at a point with a label style (and a marker style, Null for none).</summary>
        public static ObjectId Create(Point3d location, ObjectId styleId, ObjectId markerStyleId)
        {
            var db = HostApplicationServices.WorkingDatabase;
            var l = new NoteLabel { StyleId = styleId, AnchorLocation = location, LabelLocation = location };
            return db.AddObject(l, db.CurrentSpaceId);
        }
    }
}
