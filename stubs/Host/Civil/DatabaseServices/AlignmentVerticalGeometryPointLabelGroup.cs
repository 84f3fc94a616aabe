// Host stand-in: Autodesk.Civil.DatabaseServices.AlignmentVerticalGeometryPointLabelGroup, part of the civil add-on.
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    /// <summary>A group of labels at the vertical geometry points of an alignment, taken from a profile (VerticalAlignment).</summary>
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbAlignmentVerticalGeometryPointLabelGroup", "AECC_ALIGNMENT_VERTICAL_GEOMETRY_POINT_LABEL_GROUP")]
    public partial class AlignmentVerticalGeometryPointLabelGroup : LabelGroup
    {
        public ObjectId VerticalAlignment { get; set; }
    }
}
