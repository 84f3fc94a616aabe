// Host stand-in: Autodesk.Civil.DatabaseServices.LabelGroupSubEntity, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class LabelGroupSubEntity
    {
        public object AnchorInfo { get; set; }
    }
}
