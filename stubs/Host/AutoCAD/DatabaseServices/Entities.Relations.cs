// Host stand-in: the COM automation faces of drawing entities (AcadEntity, AcadLine, AcadBlockReference,
// AcadAttributeReference, AcadText), served by the managed objects themselves. A change made through
// automation opens the object for write and closes it, so the database reports it as the host does.
using System;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public abstract partial class DBObject
    {
        /// <summary>An automation edit: inside a transaction it is recorded there; otherwise the object is reported modified and closed.</summary>
        internal void ComWrite(Action change)
        {
            var top = Database?.TransactionManager.TopTransaction;
            if (top != null) top.Track(this);
            change();
            if (top == null && Database != null) { Database.RaiseModified(this); RaiseClosed(); }
        }
        internal static double[] ComPoint(Point3d p) => new[] { p.X, p.Y, p.Z };
        /// <summary>Automation's SetXData: replaces the data of the application it starts with (registered when new).</summary>
        internal void ComSetXData(short[] codes, object values)
        {
            var v = ((Array)values).Cast<object>().ToArray();
            var app = codes.Length > 0 && codes[0] == (short)DxfCode.ExtendedDataRegAppName ? Convert.ToString(v[0]) : null;
            if (app != null && Database != null && !Database.HasRegApp(app)) Database.AddObject(new RegAppTableRecord { Name = app }, Database.RegAppTableId);
            ComWrite(() => XData = new ResultBuffer(codes.Select((c, i) => new TypedValue(c, v[i])).ToArray()));
        }
        internal static Point3d ComPoint(object value) => new Point3d(((Array)value).Cast<object>().Select(Convert.ToDouble).ToArray());
    }

    public abstract partial class Entity : AcadEntity
    {
        /// <summary>Automation reached by late binding: erases the object.</summary>
        public void Delete() => Erase();
        string AcadEntity.Handle => Handle.ToString();
        /// <summary>The run-time class name, e.g. AcDbBlockReference.</summary>
        string AcadEntity.ObjectName { get => RXClass.GetClass(GetType()).Name; set => throw new InvalidOperationException("ObjectName is read-only"); }
        void AcadEntity.Highlight(bool mode) { }
        void AcadEntity.Update() { }
        void AcadEntity.GetBoundingBox(ref object minPoint, ref object maxPoint)
        {
            var x = GeometricExtents;
            minPoint = ComPoint(x.MinPoint);
            maxPoint = ComPoint(x.MaxPoint);
        }
        void AcadEntity.GetXData(string appName, ref object xDataType, ref object xDataValue) => GetXData(appName, ref xDataType, ref xDataValue);
        /// <summary>Automation (also reached by late binding): the extended data of one application as type codes and values.</summary>
        public void GetXData(string appName, ref object xDataType, ref object xDataValue)
        {
            if (!XDataByApp.TryGetValue(appName ?? "", out var l)) { xDataType = null; xDataValue = null; return; }
            xDataType = l.Select(t => t.TypeCode).ToArray();
            xDataValue = l.Select(t => t.Value).ToArray();
        }
        void AcadEntity.SetXData(short[] codes, object values) => SetXData(codes, values);
        /// <summary>Automation (also reached by late binding): replaces the extended data of the application the data starts with (registered when new).</summary>
        public void SetXData(short[] codes, object values) => ComSetXData(codes, values);
    }

    public partial class Line : AcadLine
    {
        double AcadLine.StartPoint(int i) => ComPoint(StartPoint)[i];
        double AcadLine.EndPoint(int i) => ComPoint(EndPoint)[i];
        void AcadLine.Delete() => Erase();
    }

    public partial class BlockReference : AcadBlockReference
    {
        string AcadBlockReference.Handle { get => Handle.ToString(); set => throw new InvalidOperationException("Handle is read-only"); }
        string AcadBlockReference.Name { get => Name; set => throw new InvalidOperationException("Name is read-only"); }
        string AcadBlockReference.EffectiveName => Name; // the stand-in has no dynamic blocks, so no anonymous copies
        string AcadBlockReference.Layer { get => Layer; set => ComWrite(() => Layer = value); }
        double AcadBlockReference.Rotation { get => Rotation; set => ComWrite(() => TransformBy(Matrix3d.Rotation(value - Rotation, Normal, Position))); }
        /// <summary>The insertion point as x, y, z; setting it moves the block with its attributes.</summary>
        object AcadBlockReference.InsertionPoint { get => ComPoint(Position); set => ComWrite(() => TransformBy(Matrix3d.Displacement(ComPoint(value) - Position))); }
        /// <summary>The attribute references, in order.</summary>
        object AcadBlockReference.GetAttributes() => AttributeCollection.Cast<ObjectId>().Select(id => (object)id.GetObject(OpenMode.ForRead)).ToArray();
        void AcadBlockReference.Delete() => Erase();
        void AcadBlockReference.Update() { }
    }

    public partial class AttributeReference : AcadAttributeReference
    {
        string AcadAttributeReference.TextString { get => TextString; set => ComWrite(() => TextString = value); }
    }

    public partial class DBText : AcadText
    {
        string AcadText.Handle { get => Handle.ToString(); set => throw new InvalidOperationException("Handle is read-only"); }
        string AcadText.TextString { get => TextString; set => ComWrite(() => TextString = value); }
        string AcadText.Layer { get => Layer; set => ComWrite(() => Layer = value); }
        double AcadText.Rotation { get => Rotation; set => ComWrite(() => Rotation = value); }
        object AcadText.InsertionPoint { get => ComPoint(Position); set => ComWrite(() => Position = ComPoint(value)); }
        object AcadText.TextAlignmentPoint { get => ComPoint(AlignmentPoint); set => ComWrite(() => AlignmentPoint = ComPoint(value)); }
        /// <summary>Left (base) is acAlignmentLeft and bottom centre acAlignmentBottomCenter; other justifications keep a non-zero code of their own.</summary>
        AcAlignment AcadText.Alignment
        {
            get
            {
                if (HorizontalMode == TextHorizontalMode.TextLeft && VerticalMode == TextVerticalMode.TextBase) return AcAlignment.acAlignmentLeft;
                if (HorizontalMode == TextHorizontalMode.TextCenter && VerticalMode == TextVerticalMode.TextBottom) return AcAlignment.acAlignmentBottomCenter;
                return (AcAlignment)(100 + 10 * (int)HorizontalMode + (int)VerticalMode);
            }
            set => ComWrite(() =>
            {
                // a left text justified otherwise stays where it is: its alignment point is where it stands
                if (HorizontalMode == TextHorizontalMode.TextLeft && VerticalMode == TextVerticalMode.TextBase && value != AcAlignment.acAlignmentLeft) AlignmentPoint = Position;
                int v = (int)value;
                if (value == AcAlignment.acAlignmentLeft) { HorizontalMode = TextHorizontalMode.TextLeft; VerticalMode = TextVerticalMode.TextBase; }
                else if (value == AcAlignment.acAlignmentBottomCenter) { HorizontalMode = TextHorizontalMode.TextCenter; VerticalMode = TextVerticalMode.TextBottom; }
                else { HorizontalMode = (TextHorizontalMode)((v - 100) / 10); VerticalMode = (TextVerticalMode)((v - 100) % 10); }
            });
        }
        /// <summary>Moves the text by the vector from one point to another.</summary>
        void AcadText.Move(object fromPoint, double[] toPoint) => ComWrite(() => TransformBy(Matrix3d.Displacement(ComPoint(toPoint) - ComPoint(fromPoint))));
        void AcadText.Delete() => Erase();
    }
}
