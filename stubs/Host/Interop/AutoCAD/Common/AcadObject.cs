// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadObject, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadObject
    {
        void Delete();
        string Handle { get; }
        string ObjectName { get; }
        /// <summary>Extended data of one application: type codes and values as arrays.</summary>
        void GetXData(string appName, ref object xDataType, ref object xDataValue);
        void SetXData(object xDataType, object xDataValue);
    }
}
