// Host stand-in: Autodesk.AECC.Interop.Land.AeccAlignment, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.Alignment.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccAlignment
    {
        double EndingStation { get; }
        /// <summary>The lines and arcs (Count, FirstEntity, LastEntity, EntityAtId, AddFixedLine1/3, AddFixedCurve8).</summary>
        object Entities { get; }
        void GetBoundingBox(ref object minPoint, ref object maxPoint);
        Autodesk.AutoCAD.Interop.Common.AcadLWPolyline GetLwPolyline();
        string Handle { get; }
        void Highlight(bool on);
        Autodesk.AECC.Interop.Land.AeccAlignmentLabels Labels();
        object Layer { get; set; }
        string Name { get; set; }
        string ObjectName { get; }
        void PointLocation(double station, double offset, ref double easting, ref double northing);
        object Profiles { get; }
        object ProfileViews { get; }
        double StartingStation { get; set; }
        void StationOffset(double easting, double northing, ref double station, ref double offset);
        object Style { get; }
        string StyleName { get; }
    }
}
