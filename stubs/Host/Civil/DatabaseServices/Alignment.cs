// Host stand-in: Autodesk.Civil.DatabaseServices.Alignment, part of the civil add-on.
using System;
using System.Linq;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbAlignment", "AECC_ALIGNMENT")]
    public partial class Alignment : Entity
    {
        public static Autodesk.AutoCAD.DatabaseServices.ObjectId Create(Autodesk.Civil.ApplicationServices.CivilDocument ceDoc, Autodesk.Civil.DatabaseServices.PolylineOptions polyOps, string alignmentName, string alignmentDescription, string alignmentStyleName, string alignmentLabelSet, string alignmentLayerName) { throw new NotImplementedException(); }
        public double EndingStation { get; set; }
        /// <summary>The profiles drawn along this alignment (those whose AlignmentId is it).</summary>
        public Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetProfileIds() =>
            new Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(Database.Live<Profile>().Where(p => p.AlignmentId == ObjectId).Select(p => p.ObjectId).ToArray());
        public System.Collections.Generic.IEnumerable<Autodesk.AutoCAD.DatabaseServices.ObjectId> GetProfileViewIds() { throw new NotImplementedException(); }
        public bool IsReferenceObject { get; set; }
        public string Name { get; set; }
        public void PointLocation(object staGB, double offset, double stationPointX, double stationPointY) { throw new NotImplementedException(); }
        public double StartingStation { get; set; }
        public void StationOffset(double x, double y, double stationAtManhole, double stationAtMh) { throw new NotImplementedException(); }
        public System.Collections.Generic.IEnumerable<Autodesk.Civil.DatabaseServices.SuperelevationCriticalStation> SuperelevationCriticalStations { get; set; }
        public string GetStationStringWithEquations(double station) { throw new NotImplementedException(); }
    }
}
