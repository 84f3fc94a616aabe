// Host stand-in: Autodesk.AutoCAD.DatabaseServices.HyperLink and HyperLinkCollection, part of the CAD host: the
// hyperlinks attached to an entity.
using System.Collections.Generic;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class HyperLink { }

    public partial class HyperLinkCollection : List<HyperLink> { }
}
