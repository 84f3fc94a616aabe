// Host stand-in: Autodesk.Civil.DatabaseServices.AppliedAssembly, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class AppliedAssembly
    {
        public System.Collections.Generic.IEnumerable<Autodesk.Civil.DatabaseServices.CalculatedLink> GetLinksByCode(string pointCodeName) { throw new NotImplementedException(); }
        public System.Collections.Generic.IEnumerable<Autodesk.Civil.DatabaseServices.CalculatedPoint> GetPointsByCode(string pointCodeName) { throw new NotImplementedException(); }
    }
}
