// Host stand-in: Autodesk.Civil.DatabaseServices.LabelGroup, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class LabelGroup : Entity
    {
        public object FeatureId { get; set; }
        public object LabelType { get; set; }
        public System.Collections.IEnumerable SubEntities { get; set; }
    }
}
