// Host stand-in: Autodesk.Civil.DatabaseServices.UDP, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class UDP
    {
        public object Name { get; set; }
    }
}
