// Host stand-in: Autodesk.Civil.DatabaseServices.CogoPointCollection, part of the civil add-on: the overload the
// map-import models call to add a temporary point without a description.
namespace Autodesk.Civil.DatabaseServices
{
    public partial class CogoPointCollection
    {
        public Autodesk.AutoCAD.DatabaseServices.ObjectId Add(Autodesk.AutoCAD.Geometry.Point3d location, bool useNextPointNumber) => Add(location, null, useNextPointNumber);
    }
}
