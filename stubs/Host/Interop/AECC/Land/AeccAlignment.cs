// Host stand-in: Autodesk.AECC.Interop.Land.AeccAlignment, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccAlignment
    {
        double EndingStation { get; set; }
        object Entities { get; set; }
        void GetBoundingBox(object q_minPoint, object q_maxPoint);
        Autodesk.AutoCAD.Interop.Common.AcadLWPolyline GetLwPolyline();
        string Handle { get; set; }
        void Highlight(bool arg0);
        Autodesk.AECC.Interop.Land.AeccAlignmentLabels Labels();
        object Layer { get; set; }
        string Name { get; set; }
        string ObjectName { get; set; }
        void PointLocation(object startingStation, int arg1, double startingStation2, double startingOffset);
        object Profiles { get; set; }
        object ProfileViews { get; set; }
        double StartingStation { get; set; }
        void StationOffset(object x, object y, double sta, double offset);
        object Style { get; set; }
        string StyleName { get; set; }
    }
}
