// Host stand-in: Autodesk.Civil.DatabaseServices.TinSurface, part of the civil add-on: a TIN surface built from
// its points, point groups, point files, contours, breaklines and boundaries (the last four are objects it
// owns, SurfaceDefinitionItem). The COM side (AeccTinSurface) is the same object.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbSurfaceTin", "AECC_TIN_SURFACE")]
    public partial class TinSurface : Surface, AeccTinSurface
    {
        /// <summary>Persisted: the points added to the surface (x, y, z).</summary>
        [Persisted] internal List<Point3d> Vertices { get; set; } = new List<Point3d>();
        /// <summary>Persisted: the point groups whose points the surface takes.</summary>
        [Persisted] internal List<ObjectId> PointGroupIds { get; set; } = new List<ObjectId>();

        private List<SurfaceDefinitionItem> Items => IsNewObject ? new List<SurfaceDefinitionItem>() : Database.OwnedBy(ObjectId).OfType<SurfaceDefinitionItem>().ToList();
        private IEnumerable<Point3d> GroupPoints => PointGroupIds.Select(id => id.Target).OfType<PointGroup>().Where(g => !g.IsErased)
            .SelectMany(g => Database.Live<CogoPoint>().Where(g.Includes)).Select(p => p.Location);

        internal override (IEnumerable<Point3d>, IList<List<Point2d>>, IList<List<Point2d>>, IList<List<Point2d>>) Data()
        {
            var items = Items;
            List<List<Point2d>> Rings(AeccBoundaryType t) => items.Where(i => i.Kind == SurfaceDefinitionKind.Boundary && i.BoundaryType == t).Select(i => i.Points.Select(p => new Point2d(p.X, p.Y)).ToList()).ToList();
            var pts = GroupPoints.Concat(Vertices).Concat(items.Where(i => i.Kind != SurfaceDefinitionKind.Boundary).SelectMany(i => i.Points));
            return (pts.ToList(), Rings(AeccBoundaryType.aeccBoundaryOuter), Rings(AeccBoundaryType.aeccBoundaryDataClip), null);
        }
        internal override string DataKey() => Key(Vertices) + "|" + Key(GroupPoints) + "|" + string.Join("|", Items.Select(i => i.Handle + ":" + i.BoundaryType + ":" + Key(i.Points)));

        /// <summary>Adds an empty TIN surface with a name and style to the working drawing's model space.</summary>
        public static ObjectId Create(string name, ObjectId styleId)
        {
            var db = HostApplicationServices.WorkingDatabase;
            return db.AddObject(new TinSurface { Name = name ?? "", StyleId = styleId }, db.ModelSpaceId);
        }

        public void AddVertices(Point3dCollection points) { Edit(); Vertices.AddRange(points.Cast<Point3d>()); }

        /// <summary>The surface's vertices that lie inside (or on) any of the closed polylines.</summary>
        public TinSurfaceVertex[] GetVerticesInsidePolylines(ObjectIdCollection polylines)
        {
            var rings = polylines.Cast<ObjectId>().Select(id => PointsOf(id.GetObject(OpenMode.ForRead)).Select(p => new Point2d(p.X, p.Y)).ToList()).ToList();
            return Model.V.Where(v => rings.Any(r => Tin.Inside(r, v.X, v.Y) || OnRing(r, v))).Select(v => new TinSurfaceVertex(v)).ToArray();
        }
        private static bool OnRing(List<Point2d> r, Point3d v)
        {
            for (int i = 0; i < r.Count; i++)
            {
                Point2d a = r[i], b = r[(i + 1) % r.Count]; var p = new Point2d(v.X, v.Y);
                if (Math.Abs(a.GetDistanceTo(p) + p.GetDistanceTo(b) - a.GetDistanceTo(b)) < 1e-7) return true;
            }
            return false;
        }

        private void Edit() => Database?.TransactionManager.NoteOpenForWrite(this);

        /// <summary>Adds a definition item (breakline, boundary, contours) taking the points of entities.</summary>
        internal SurfaceDefinitionItem AddItem(SurfaceDefinitionKind kind, object entities, string name)
        {
            var ents = EntitiesOf(entities).ToList();
            var item = new SurfaceDefinitionItem { Kind = kind, Name = name ?? "", EntityIds = ents.Select(e => e.ObjectId).ToList(), Points = ents.SelectMany(PointsOf).ToList() };
            Database.AddObject(item, ObjectId);
            Edit();
            return item;
        }

        // ---- COM (AeccTinSurface) ----
        public override AeccSurfaceType Type => AeccSurfaceType.aecckTinSurface;
        public void AddPointMultiple(double[] points)
        {
            if (points == null || points.Length % 3 != 0) throw new ArgumentException("the points must be x, y, z triples");
            Edit();
            for (int i = 0; i + 2 < points.Length; i += 3) Vertices.Add(new Point3d(points[i], points[i + 1], points[i + 2]));
        }
        public object Boundaries => new DefinitionItems(this, SurfaceDefinitionKind.Boundary);
        public AeccSurfaceBreaklines Breaklines => new DefinitionItems(this, SurfaceDefinitionKind.Breakline);
        public AeccSurfaceContours Contours => new DefinitionItems(this, SurfaceDefinitionKind.Contour);
        public object[] ExtractBorder(int type) => ExtractBorder(SurfaceExtractionSettingsType.Plan).Cast<ObjectId>().Select(id => (object)id.Target).ToArray();
        /// <summary>The other surface's points replace this surface's points inside its borders.</summary>
        public void PasteSurface(AeccTinSurface surface)
        {
            var other = (Surface)surface;
            if (other == this) throw new ArgumentException("a surface cannot be pasted into itself");
            var borders = other.Model.Border().Select(r => r.Select(p => new Point2d(p.X, p.Y)).ToList()).ToList();
            var kept = Model.V.Where(v => !borders.Any(b => Tin.Inside(b, v.X, v.Y))).ToList();
            Edit();
            Vertices = kept.Concat(other.Model.V).ToList();
            foreach (var i in Items.Where(i => i.Kind != SurfaceDefinitionKind.Boundary)) i.Erase();
            PointGroupIds = new List<ObjectId>();
        }
        public object PointFiles => new PointFileList(this);
        public object PointGroups => new PointGroupList(this);
        public void Rebuild() { }
        public void Update() { }
        /// <summary>x, y, z of the points along the line between two plan points where the surface is.</summary>
        public object SampleElevations(double x1, double y1, double x2, double y2) =>
            Sample(new[] { new Point2d(x1, y1), new Point2d(x2, y2) }).SelectMany(p => new[] { p.X, p.Y, p.Z }).ToArray();

        /// <summary>The breaklines, boundaries or contours of the surface.</summary>
        public sealed class DefinitionItems : AeccSurfaceBreaklines, AeccSurfaceContours
        {
            private readonly TinSurface s; private readonly SurfaceDefinitionKind kind;
            internal DefinitionItems(TinSurface surface, SurfaceDefinitionKind k) { s = surface; kind = k; }
            private List<SurfaceDefinitionItem> List => s.Items.Where(i => i.Kind == kind).ToList();
            public double Count => List.Count;
            public object this[long i] => i >= 0 && i < List.Count ? List[(int)i] : throw new ArgumentException("there is no item " + i);
            public void Remove(int index) { var l = List; if (index < 0 || index >= l.Count) throw new ArgumentException("there is no item " + index); l[index].Erase(); s.Edit(); }
            public System.Collections.IEnumerator GetEnumerator() => List.GetEnumerator();
            public object AddStandardBreakline(object entities, string name, double midOrdinateDistance = 1.0) => s.AddItem(SurfaceDefinitionKind.Breakline, entities, name);
            public object Add(object entities, string name, int weedingDistance, int weedingAngle, int supplementDistance, int midOrdinateDistance) => s.AddItem(SurfaceDefinitionKind.Contour, entities, name);
            /// <summary>Adds a boundary from a closed entity: outer (triangles outside are dropped) or data clip (points outside are left out).</summary>
            public object Add(object entity, string name, AeccBoundaryType type, bool nonDestructive, double midOrdinateDistance)
            {
                var item = s.AddItem(SurfaceDefinitionKind.Boundary, entity, name);
                item.BoundaryType = type; item.NonDestructive = nonDestructive;
                return item;
            }
        }

        /// <summary>The point groups a surface takes its points from.</summary>
        public sealed class PointGroupList
        {
            private readonly TinSurface s;
            internal PointGroupList(TinSurface surface) { s = surface; }
            public int Count => s.PointGroupIds.Count;
            public void Add(object group) { s.Edit(); s.PointGroupIds.Add(((DBObject)group).ObjectId); }
        }

        /// <summary>Point files read into the surface: each line "point,easting/northing...,z" in the given format.</summary>
        public sealed class PointFileList
        {
            private readonly TinSurface s;
            internal PointFileList(TinSurface surface) { s = surface; }
            /// <summary>Reads a comma-delimited point file; the format name gives the column order (P N E Z, P E N Z, N E Z, E N Z...).</summary>
            public void Add(string fileName, string format, bool expandCoordinateData, bool useAdjustedElevation, bool useFileExtension)
            {
                var path = DrawingFile.Normalize(fileName);
                if (!File.Exists(path)) throw new FileNotFoundException("cannot find the point file " + fileName);
                var order = new string(format.TakeWhile(c => c != '(').Where(char.IsLetter).Select(char.ToUpperInvariant).ToArray());
                int ix = order.IndexOf('E'), iy = order.IndexOf('N'), iz = order.IndexOf('Z');
                if (ix < 0 || iy < 0 || iz < 0) throw new ArgumentException("unknown point file format " + format);
                var pts = new List<Point3d>();
                foreach (var line in File.ReadAllLines(path))
                {
                    var f = line.Split(',');
                    if (f.Length < order.Length) continue;
                    if (double.TryParse(f[ix], NumberStyles.Float, CultureInfo.InvariantCulture, out var x) && double.TryParse(f[iy], NumberStyles.Float, CultureInfo.InvariantCulture, out var y) && double.TryParse(f[iz], NumberStyles.Float, CultureInfo.InvariantCulture, out var z))
                        pts.Add(new Point3d(x, y, z));
                }
                s.AddVertices(new Point3dCollection(pts.ToArray()));
            }
        }
    }

    public enum SurfaceDefinitionKind { Breakline, Boundary, Contour }

    /// <summary>
    /// Stand-in only: one breakline, boundary or contour group of a TIN surface, with the points it took from its
    /// entities and the ids of those entities.
    /// </summary>
    [OwnedBy(typeof(TinSurface))]
    public partial class SurfaceDefinitionItem : DBObject
    {
        public SurfaceDefinitionKind Kind { get; set; }
        public string Name { get; set; } = "";
        public AeccBoundaryType BoundaryType { get; set; }
        public bool NonDestructive { get; set; }
        public List<Point3d> Points { get; set; } = new List<Point3d>();
        public List<ObjectId> EntityIds { get; set; } = new List<ObjectId>();
        /// <summary>The entity a breakline took (by position).</summary>
        public object BreaklineEntities(int index) => index >= 0 && index < EntityIds.Count ? EntityIds[index].Target : throw new ArgumentException("there is no entity " + index);
        public object BoundaryEntity => EntityIds.Count > 0 ? EntityIds[0].Target : null;
    }
}
