// Host stand-in: the civil add-on's styles of alignments and profiles (Autodesk.Civil.DatabaseServices.Styles):
// named styles of the drawing, each its own COM style object.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class AlignmentStyle : StyleBase, Autodesk.AECC.Interop.Land.AeccAlignmentStyle
    {
        void Autodesk.AECC.Interop.Land.AeccAlignmentStyle.Delete() => Erase();
    }

    /// <summary>A set of alignment label styles, named.</summary>
    public partial class AlignmentLabelSetStyle : StyleBase, Autodesk.AECC.Interop.Land.AeccAlignmentLabelStyleSet { }

    public partial class ProfileStyle : StyleBase, Autodesk.AECC.Interop.Land.AeccProfileStyle { }
}

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccAlignmentLabelStyleSet
    {
        string Name { get; set; }
    }

    public partial interface AeccAlignmentLabelStyleSets
    {
        AeccAlignmentLabelStyleSet this[object index] { get; }
    }
}
