// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.LabelStyleTextComponent, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class LabelStyleTextComponent
    {
        public object General { get; set; }
        public string Name { get; set; }
        public object ObjectId { get; set; }
        public object Text { get; set; }
    }
}
