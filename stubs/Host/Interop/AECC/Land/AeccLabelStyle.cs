// Host stand-in: Autodesk.AECC.Interop.Land.AeccLabelStyle, part of the civil add-on's COM automation; point
// label styles are served by Autodesk.Civil.DatabaseServices.Styles.PointLabelStyle.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccLabelStyle
    {
        void Delete();
        string Name { get; set; }
        object LabelProperties { get; set; }
        object TextComponents { get; set; }
    }
}
