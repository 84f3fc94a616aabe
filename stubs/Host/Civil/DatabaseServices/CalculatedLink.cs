// Host stand-in: Autodesk.Civil.DatabaseServices.CalculatedLink, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class CalculatedLink
    {
        public System.Collections.Generic.IEnumerable<Autodesk.Civil.DatabaseServices.CalculatedPoint> CalculatedPoints { get; set; }
    }
}
