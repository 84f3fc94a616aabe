// Host stand-in: Autodesk.Civil.DatabaseServices.AlignmentVerticalGeometryPointLabelGroup, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class AlignmentVerticalGeometryPointLabelGroup
    {
        public object VerticalAlignment { get; set; }
    }
}
