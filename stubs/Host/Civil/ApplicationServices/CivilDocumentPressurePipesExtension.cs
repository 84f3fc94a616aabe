// Host stand-in: Autodesk.Civil.ApplicationServices.CivilDocumentPressurePipesExtension, part of the civil add-on.
using System;

namespace Autodesk.Civil.ApplicationServices
{
    public static partial class CivilDocumentPressurePipesExtension
    {
        public static System.Collections.Generic.IEnumerable<Autodesk.AutoCAD.DatabaseServices.ObjectId> GetPressurePipeNetworkIds(Autodesk.Civil.ApplicationServices.CivilDocument civDoc) { throw new NotImplementedException(); }
    }
}
