// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadText, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadText
    {
        bool Alignment { get; set; }
        void Delete();
        string Handle { get; set; }
        double InsertionPoint(int arg0);
        void Move(object textAlignmentPoint, double[] newLocation);
        double Rotation { get; set; }
        double TextAlignmentPoint(int arg0);
        string TextString { get; set; }
        string Layer { get; set; }
    }
}
