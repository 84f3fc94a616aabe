// Host stand-in: Autodesk.Civil.DatabaseServices.Site, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Site : Autodesk.AutoCAD.DatabaseServices.DBObject
    {
        public object GetParcelIds { get; set; }
    }
}
