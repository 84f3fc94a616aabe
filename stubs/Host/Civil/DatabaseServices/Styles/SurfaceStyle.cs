// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.SurfaceStyle, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class SurfaceStyle : StyleBase
    {
        public object GetDisplayStylePlan(object boundary) { throw new NotImplementedException(); }
    }
}
