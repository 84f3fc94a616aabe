// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadLeader, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadLeader
    {
        double ArrowheadSize { get; set; }
        double[] Coordinates { get; set; }
        void Delete();
        string Handle { get; set; }
    }
}
