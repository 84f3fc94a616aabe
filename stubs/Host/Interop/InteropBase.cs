// Host stand-in: the base COM automation interfaces that part 010's interop interfaces extend.
using System.Collections;

namespace Autodesk.AEC.Interop.Base
{
    public partial interface IAecObject
    {
    }
}

namespace Autodesk.AEC.Interop.UIBase
{
    public partial interface IAecBaseApplication
    {
    }

    public partial interface IAecBaseDocument
    {
    }
}

namespace Autodesk.AECC.Interop.Land
{
    public partial interface IAeccEntity : Autodesk.AutoCAD.Interop.Common.AcadEntity
    {
    }

    public partial interface IAeccStyle : Autodesk.AEC.Interop.Base.IAecObject
    {
    }

    public partial interface IAeccGraph : IAeccEntity
    {
    }

    public partial interface AeccDisplayStyle
    {
            int Color { get; set; }
        string Layer { get; set; }
    }

    public partial interface AeccSettingsRoot
    {
            object DrawingSettings { get; set; }
        object GeneralSettings { get; set; }
    }

    public partial interface AeccProfileViewStyles : IEnumerable
    {
    }

    public partial interface AeccPointDescriptionKeySets : IAeccPointDescriptionKeySets
    {
    }

    public partial interface AeccAlignmentLabelStyleSets : IEnumerable
    {
    }
}

namespace Autodesk.AutoCAD.Interop
{
    public partial interface AcadSelectionSets : IEnumerable
    {
    }
}

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadAcCmColor
    {
    }

    /// <summary>
    /// Only the three special values are defined in this stub; the COM enum also lists fixed
    /// weights such as acLnWt000.
    /// </summary>
    public enum ACAD_LWEIGHT
    {
        acLnWtByLayer = -1,
        acLnWtByBlock = -2,
        acLnWtByLwDefault = -3,
    }
}
