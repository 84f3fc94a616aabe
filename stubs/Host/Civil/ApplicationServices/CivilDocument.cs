// Host stand-in: Autodesk.Civil.ApplicationServices.CivilDocument, part of the civil add-on.
using System;

namespace Autodesk.Civil.ApplicationServices
{
    public partial class CivilDocument
    {
        public Autodesk.Civil.DatabaseServices.CogoPointCollection CogoPoints { get; set; }
        public object GetAlignmentIds() { throw new NotImplementedException(); }
        public System.Collections.Generic.IEnumerable<Autodesk.AutoCAD.DatabaseServices.ObjectId> GetPipeNetworkIds() { throw new NotImplementedException(); }
        public System.Collections.Generic.IEnumerable<Autodesk.AutoCAD.DatabaseServices.ObjectId> GetSitelessAlignmentIds() { throw new NotImplementedException(); }
        public object GetSurfaceIds() { throw new NotImplementedException(); }
        public Autodesk.Civil.DatabaseServices.PointGroupCollection PointGroups { get; set; }
        public Autodesk.Civil.DatabaseServices.UDPClassificationCollection PointUDPClassifications { get; set; }
        public object Settings { get; set; }
        public object Styles() { throw new NotImplementedException(); }
        public System.Collections.IEnumerable PointUDPs { get; set; }
    }
}
