// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.ProfileViewBandItemCollection, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class ProfileViewBandItemCollection : System.Collections.IEnumerable
    {
        public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
    }
}
