// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadObject, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadObject
    {
        void Delete();
        object ObjectName { get; set; }
        void SetXData(short[] valueType, object[] values);
    }
}
