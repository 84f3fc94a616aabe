// Host stand-in: Autodesk.Civil.DatabaseServices.LabelGroup, part of the civil add-on: a group of labels of one
// kind (LabelType) along a feature; its labels are the LabelGroupSubEntity objects it owns, showing the group's style.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbLabelGroup", "AECC_LABEL_GROUP")]
    public partial class LabelGroup : Entity
    {
        public ObjectId FeatureId { get; set; }
        public LabelType LabelType { get; set; }
        public IEnumerable<LabelGroupSubEntity> SubEntities => IsNewObject ? new List<LabelGroupSubEntity>() : Database.OwnedBy(ObjectId).OfType<LabelGroupSubEntity>().ToList();
    }
}
