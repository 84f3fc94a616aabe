// Host stand-in: Autodesk.Civil.DatabaseServices.LabelGroupSubEntity, part of the civil add-on: one label of a label
// group, anchored at AnchorLocation, showing the group's style; a reference component names its target per label
// (ReferenceTargets, by the component's handle).
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.DatabaseServices.Styles;

namespace Autodesk.Civil.DatabaseServices
{
    [OwnedBy(typeof(LabelGroup))]
    public partial class LabelGroupSubEntity : DBObject, ICommonLabel
    {
        public Point3d AnchorLocation { get; set; }
        public Dictionary<string, ObjectId> ReferenceTargets { get; set; } = new Dictionary<string, ObjectId>(StringComparer.OrdinalIgnoreCase);
        public AnchorInfo AnchorInfo => new AnchorInfo(AnchorLocation);
        private LabelGroup Group => (LabelGroup)OwnerId.Target;
        public ObjectIdCollection GetTextComponentIds() => new ObjectIdCollection(((Group.StyleId.Target as LabelStyle)?.TextComponentIds ?? new List<ObjectId>()).ToArray());
        public ObjectId GetReferenceTextTarget(ObjectId componentId) => ReferenceTargets.TryGetValue(componentId.Handle.ToString(), out var id) ? id : ObjectId.Null;
    }
}
