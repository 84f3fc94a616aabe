// Host stand-in: Autodesk.Civil.DatabaseServices.TinSurfaceVertex, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class TinSurfaceVertex
    {
        public object Location { get; set; }
    }
}
