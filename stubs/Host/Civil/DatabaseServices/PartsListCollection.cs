// Host stand-in: Autodesk.Civil.DatabaseServices.PartsListCollection, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class PartsListCollection : System.Collections.IEnumerable
    {
        public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
    }
}
