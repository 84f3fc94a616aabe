// Host stand-in: Autodesk.AECC.Interop.Land.AeccAlignmentStyle, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.Styles.AlignmentStyle.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccAlignmentStyle
    {
        void Delete();
        string Name { get; set; }
    }
}
