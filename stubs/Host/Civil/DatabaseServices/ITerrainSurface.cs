// Host stand-in: Autodesk.Civil.DatabaseServices.ITerrainSurface, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial interface ITerrainSurface
    {
        Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection ExtractContoursAt(double elevationLisp);
    }
}
