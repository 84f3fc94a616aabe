// Host stand-in: Autodesk.Civil.DatabaseServices.BaselineRegion, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class BaselineRegion
    {
        public System.Collections.Generic.IEnumerable<Autodesk.Civil.DatabaseServices.AppliedAssembly> AppliedAssemblies { get; set; }
    }
}
