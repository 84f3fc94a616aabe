// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadLine, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadLine : AcadEntity
    {
        void Delete();
        double EndPoint(int i);
        double StartPoint(int i);
    }
}
