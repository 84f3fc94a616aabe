// Host stand-in: a point label style of the civil add-on; the COM side (AeccLabelStyle) is the same object.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class PointLabelStyle : StyleBase, Autodesk.AECC.Interop.Land.AeccLabelStyle, Autodesk.AECC.Interop.Land.AeccPointLabelStyle
    {
        public void Delete() => Erase();
        object Autodesk.AECC.Interop.Land.AeccLabelStyle.LabelProperties { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        object Autodesk.AECC.Interop.Land.AeccLabelStyle.TextComponents { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
    }
}
