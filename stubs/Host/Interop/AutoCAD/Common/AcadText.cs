// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadText, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadText
    {
        Autodesk.AutoCAD.Interop.Common.AcAlignment Alignment { get; set; }
        void Delete();
        string Handle { get; set; }
        object InsertionPoint { get; set; }
        void Move(object fromPoint, double[] toPoint);
        double Rotation { get; set; }
        object TextAlignmentPoint { get; set; }
        string TextString { get; set; }
        string Layer { get; set; }
    }
}
