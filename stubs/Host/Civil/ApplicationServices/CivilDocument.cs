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
        /// <summary>The drawing's civil settings (a SettingsRoot; callers reach its members by late binding).</summary>
        public object Settings => new Autodesk.Civil.Settings.SettingsRoot(Database);
        public object Styles() { throw new NotImplementedException(); }
        public System.Collections.IEnumerable GetSiteIds { get; set; }
        public System.Collections.IEnumerable PointUDPs { get; set; }
    }
}
