// Host stand-in: Autodesk.Civil.ApplicationServices.CivilDocument, part of the civil add-on: the civil objects of
// a drawing, found in its database.
using System;
using System.Linq;
using Autodesk.Civil.DatabaseServices;

namespace Autodesk.Civil.ApplicationServices
{
    public partial class CivilDocument
    {
        public CogoPointCollection CogoPoints => new CogoPointCollection(Database);
        public Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetAlignmentIds() => new Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(Database.Live<Alignment>().Select(a => a.ObjectId).ToArray());
        public Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetPipeNetworkIds() => new Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(Database.Live<Network>().Select(n => n.ObjectId).ToArray());
        /// <summary>The surfaces of the drawing.</summary>
        public Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetSurfaceIds() => new Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(Database.Live<Surface>().Select(s => s.ObjectId).ToArray());
        public PointGroupCollection PointGroups => new PointGroupCollection(Database);
        public UDPClassificationCollection PointUDPClassifications => new UDPClassificationCollection(Database, "Point");
        /// <summary>The user-defined property definitions of points, of every classification.</summary>
        public System.Collections.Generic.IEnumerable<UDP> PointUDPs => UDPClassification.Of(Database, "Point").SelectMany(c => c.UDPs).ToList();
        public object Settings => new Autodesk.Civil.Settings.SettingsRoot(Database);
        /// <summary>The styles of the drawing by kind (reached by late binding).</summary>
        public Autodesk.Civil.DatabaseServices.Styles.StylesRoot Styles => new Autodesk.Civil.DatabaseServices.Styles.StylesRoot(Database);
        public Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetSiteIds() => new Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(Database.Live<Site>().Select(s => s.ObjectId).ToArray());
    }
}
