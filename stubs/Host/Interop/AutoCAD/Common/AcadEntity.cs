// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadEntity, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadEntity : AcadObject
    {
        void GetBoundingBox(ref object minPoint, ref object maxPoint);
        /// <summary>Extended data of one application: type codes and values as arrays (both Nothing when there is none).</summary>
        void GetXData(string appName, ref object xDataType, ref object xDataValue);
        string Handle { get; }
        void Highlight(bool mode);
        string ObjectName { get; set; }
        void SetXData(short[] codes, object values);
        void Update();
    }
}
