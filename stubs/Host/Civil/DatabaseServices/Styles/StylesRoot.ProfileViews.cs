// Host stand-in: a changed profile PVI changes its profile (the marker, profile view label and general note label
// styles of a drawing are in StylesRoot.Data.cs).
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class ProfilePVI
    {
        /// <summary>A changed PVI changes its profile.</summary>
        internal override System.Collections.Generic.IEnumerable<Autodesk.AutoCAD.DatabaseServices.DBObject> DrawnBy() { if (OwnerId.Target is Profile p) yield return p; }
    }
}
