// Host stand-in: the COM automation face of every drawing object and entity (AcadObject, AcadEntity): the same
// objects as the managed side, so a handle, extended data or an erase seen through one is seen through the other.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Interop.Common;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public abstract partial class DBObject : AcadObject
    {
        string AcadObject.Handle => Handle.ToString();
        string AcadObject.ObjectName => Autodesk.AutoCAD.Runtime.RXClass.GetClass(GetType()).Name;
        void AcadObject.Delete() => Erase();

        /// <summary>The application's extended data as type codes and values; both stay Nothing when there is none.</summary>
        void AcadObject.GetXData(string appName, ref object xDataType, ref object xDataValue)
        {
            if (!XDataByApp.TryGetValue(appName ?? "", out var l)) { xDataType = null; xDataValue = null; return; }
            xDataType = l.Select(t => t.TypeCode).ToArray();
            xDataValue = l.Select(t => t.Value).ToArray();
        }

        /// <summary>Replaces the extended data of the application the data starts with (registered when new).</summary>
        void AcadObject.SetXData(object xDataType, object xDataValue)
        {
            var codes = ((Array)xDataType).Cast<object>().Select(Convert.ToInt16).ToArray();
            var values = ((Array)xDataValue).Cast<object>().ToArray();
            var list = new List<TypedValue>();
            for (int i = 0; i < codes.Length; i++) list.Add(new TypedValue(codes[i], values[i]));
            if (list.Count > 0 && list[0].TypeCode == (short)DxfCode.ExtendedDataRegAppName && Database != null && !Database.HasRegApp(Convert.ToString(list[0].Value)))
                Database.AddObject(new RegAppTableRecord { Name = Convert.ToString(list[0].Value) }, Database.RegAppTableId);
            Database?.TransactionManager.NoteOpenForWrite(this);
            XData = new ResultBuffer(list.ToArray());
        }
    }

    public abstract partial class Entity : AcadEntity
    {
        void AcadEntity.GetBoundingBox(ref object minPoint, ref object maxPoint)
        {
            var x = GeometricExtents;
            minPoint = new[] { x.MinPoint.X, x.MinPoint.Y, x.MinPoint.Z };
            maxPoint = new[] { x.MaxPoint.X, x.MaxPoint.Y, x.MaxPoint.Z };
        }
        void AcadEntity.Highlight(bool mode) { }
        void AcadEntity.Update() { }
    }
}
