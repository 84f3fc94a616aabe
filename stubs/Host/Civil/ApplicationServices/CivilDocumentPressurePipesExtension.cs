// Host stand-in: Autodesk.Civil.ApplicationServices.CivilDocumentPressurePipesExtension, part of the civil add-on.
using System;
using System.Linq;

namespace Autodesk.Civil.ApplicationServices
{
    public static partial class CivilDocumentPressurePipesExtension
    {
        /// <summary>The drawing's pressure pipe networks.</summary>
        public static Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetPressurePipeNetworkIds(this Autodesk.Civil.ApplicationServices.CivilDocument civDoc) =>
            new Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(civDoc.Database.Live<Autodesk.Civil.DatabaseServices.PressurePipeNetwork>().Select(n => n.ObjectId).ToArray());
    }
}
