// Host stand-in: Autodesk.Civil.DatabaseServices.UDPClassification, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class UDPClassification
    {
        public System.Collections.Generic.IEnumerable<Autodesk.Civil.DatabaseServices.UDP> UDPs { get; set; }
    }
}
