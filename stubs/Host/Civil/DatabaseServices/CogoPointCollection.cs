// Host stand-in: Autodesk.Civil.DatabaseServices.CogoPointCollection, part of the civil add-on: the points of a
// drawing. A new point takes the next free number from the drawing's point settings and goes to model space.
using System;
using System.Collections;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.Settings;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class CogoPointCollection : IEnumerable
    {
        private readonly Database db;
        internal CogoPointCollection(Database database) { db = database; }
        public int Count => db.Live<CogoPoint>().Count();
        public IEnumerator GetEnumerator() => db.Live<CogoPoint>().Select(p => p.ObjectId).ToList().GetEnumerator();
        public ObjectId GetPointByPointNumber(uint number) =>
            db.Live<CogoPoint>().FirstOrDefault(p => p.PointNumber == number)?.ObjectId ?? throw new ArgumentException("there is no point number " + number);
        public ObjectId Add(Point3d location, string description, bool useNextPointNumber) => Add(db, location, description).ObjectId;
        public ObjectId Add(Point3d location, bool useNextPointNumber) => Add(db, location, "").ObjectId;

        /// <summary>Adds a point at the next free number, at or after the drawing's next point number, which then moves past it.</summary>
        internal static CogoPoint Add(Database db, Point3d location, string description)
        {
            var settings = StandIn.CivilData.Of<PointCreationSettings>(db);
            var used = new System.Collections.Generic.HashSet<uint>(db.Live<CogoPoint>().Select(p => p.PointNumber));
            uint n = Math.Max(1, settings.NextPointNumber);
            while (used.Contains(n)) n++;
            var p = new CogoPoint { PointNumber = n, Location = location };
            using (var tr = db.TransactionManager.StartTransaction())
            {
                ((BlockTableRecord)tr.GetObject(db.ModelSpaceId, OpenMode.ForWrite)).AppendEntity(p);
                tr.AddNewlyCreatedDBObject(p, true);
                ((Autodesk.AECC.Interop.Land.AeccPoint)p).RawDescription = description;
                tr.Commit();
            }
            settings.NextPointNumber = n + 1;
            return p;
        }
    }
}
