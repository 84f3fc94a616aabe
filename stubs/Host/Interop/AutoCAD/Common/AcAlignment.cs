// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcAlignment, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    /// <summary>A text's justification; left (the default) is 0, any other is a non-zero value.</summary>
    public enum AcAlignment
    {
        acAlignmentLeft = 0,
        acAlignmentBottomCenter = 1,
    }
}
