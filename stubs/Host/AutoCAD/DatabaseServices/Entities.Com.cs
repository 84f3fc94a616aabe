// Host stand-in: the COM automation faces (Autodesk.AutoCAD.Interop.Common) of the drawing's objects: layers,
// block definitions, points, text, block references and attributes are their own COM objects.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Interop.Common;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public abstract partial class DBObject : AcadObject
    {
        void AcadObject.Delete() => Erase();
        /// <summary>The run-time class name, e.g. "AcDbPoint".</summary>
        object AcadObject.ObjectName { get => Runtime.RXClass.GetClass(GetType()).Name; set => throw new NotSupportedException("ObjectName is read-only"); }
        void AcadObject.SetXData(short[] codes, object[] values) => ComSetXData(codes, values);
        /// <summary>The COM object with a handle written in hex, or Nothing.</summary>
        internal static object ByHandleText(Database db, string hex) =>
            long.TryParse(hex, System.Globalization.NumberStyles.HexNumber, null, out var h) ? db.TryGetObjectId(h).Target : null;
    }

    public partial class LayerTable : AcadLayers
    {
        private IEnumerable<LayerTableRecord> Layers => Database.OwnedBy(ObjectId).OfType<LayerTableRecord>();
        int AcadLayers.Count => Layers.Count();
        AcadLayer AcadLayers.Item(object index) => index is string name ? (AcadLayer)this[name].Target : Layers.ElementAt(Convert.ToInt32(index));
        /// <summary>Adds a layer, or gives the one of that name.</summary>
        AcadLayer AcadLayers.Add(string name) => Has(name) ? (AcadLayer)this[name].Target : (AcadLayer)Add(new LayerTableRecord { Name = name }).Target;
        IEnumerator IEnumerable.GetEnumerator() => Layers.ToList().GetEnumerator();
    }

    public partial class LayerTableRecord : AcadLayer { }

    public partial class BlockTable
    {
        /// <summary>The COM face of the block table: its block definitions by name (its own indexer gives ids).</summary>
        internal AcadBlocks Com => new StandIn.ComBlocks(Database.OwnedBy(ObjectId).OfType<BlockTableRecord>());
    }

    public partial class BlockTableRecord : AcadBlock, AcadModelSpace
    {
        private List<Entity> Entities => Database.OwnedBy(ObjectId).OfType<Entity>().ToList();
        double AcadBlock.Count { get => Entities.Count; set => throw new NotSupportedException(); }
        bool AcadBlock.IsXRef { get => IsFromExternalReference; set => throw new NotSupportedException(); }
        object AcadBlock.this[int i] => Entities[i];
        /// <summary>Inserts a block by name, or a drawing file (its model space becoming a block named after the file).</summary>
        AcadBlockReference AcadModelSpace.InsertBlock(double[] at, string name, int xs, int ys, int zs, int rotation)
        {
            var bt = (BlockTable)Database.BlockTableId.Target;
            var blockName = System.IO.Path.GetFileNameWithoutExtension(DrawingFile.Normalize(name));
            ObjectId def = bt.Has(blockName) ? bt[blockName] : ObjectId.Null;
            if (def.IsNull)
            {
                var path = DrawingFile.Normalize(name);
                if (!System.IO.File.Exists(path)) throw new Runtime.Exception(Runtime.ErrorStatus.FileNotFound, "cannot find " + name);
                var src = new Database(false, true);
                src.ReadDwgFile(path, System.IO.FileShare.Read, true, null);
                var btr = new BlockTableRecord { Name = blockName };
                def = bt.Add(btr);
                foreach (var e in src.OwnedBy(src.ModelSpaceId).OfType<Entity>())
                {
                    var copy = (Entity)Activator.CreateInstance(e.GetType(), true);
                    DrawingFile.Restore(copy, DrawingFile.Snapshot(e));
                    btr.AppendEntity(copy);
                }
            }
            var r = new BlockReference(new Point3d(at[0], at[1], at.Length > 2 ? at[2] : 0), def) { ScaleFactors = new Scale3d(xs, ys, zs), Rotation = rotation };
            AppendEntity(r);
            // the insert gets an attribute reference of each (not constant) attribute definition of the block
            foreach (var ad in Database.OwnedBy(def).OfType<AttributeDefinition>().Where(a => !a.Constant))
            {
                var ar = new AttributeReference();
                ar.SetAttributeFromBlock(ad, r.BlockTransform);
                r.AttributeCollection.AppendAttribute(ar);
            }
            return r;
        }
        /// <summary>Adds a 3D polyline through x, y, z triples.</summary>
        Acad3DPolyline AcadModelSpace.Add3DPoly(double[] pts)
        {
            var p = new Polyline3d(Poly3dType.SimplePoly, new Point3dCollection(Enumerable.Range(0, pts.Length / 3).Select(i => new Point3d(pts[3 * i], pts[3 * i + 1], pts[3 * i + 2])).ToArray()), false);
            AppendEntity(p);
            return p;
        }
        /// <summary>Adds a lightweight polyline through x, y pairs.</summary>
        AcadLWPolyline AcadModelSpace.AddLightWeightPolyline(object xy)
        {
            var v = ((Array)xy).Cast<object>().Select(Convert.ToDouble).ToArray();
            var p = new Polyline();
            for (int i = 0; i + 1 < v.Length; i += 2) p.AddVertexAt(i / 2, new Point2d(v[i], v[i + 1]), 0, 0, 0);
            AppendEntity(p);
            return p;
        }
        AcadLine AcadModelSpace.AddLine(object start, object end)
        {
            var l = new Line(ComPoint(start), ComPoint(end));
            AppendEntity(l);
            return l;
        }
    }

    public partial class DBPoint : AcadPoint
    {
        double AcadPoint.Coordinates(int i) => ComPoint(Position)[i];
    }

    public partial class MText : AcadMText
    {
        double AcadMText.InsertionPoint(int i) => ComPoint(Location)[i];
        object AcadMText.TextString { get => Text; set => Contents = Convert.ToString(value); }
        void AcadMText.Delete() => Erase();
    }

    public partial class AttributeReference : AcadAttributeReference
    {
        string AcadAttributeReference.TagString { get => Tag; set => Tag = value; }
        double AcadAttributeReference.InsertionPoint(int i) => ComPoint(Position)[i];
    }

    public partial class AttributeDefinition : AcadAttribute
    {
        string AcadAttribute.TagString { get => Tag; set => Tag = value; }
    }
}
