// Host stand-in: Autodesk.Civil.DatabaseServices.UDPClassificationCollection, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class UDPClassificationCollection : System.Collections.IEnumerable
    {
        public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
    }
}
