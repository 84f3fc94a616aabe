// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.PartSize, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class PartSize
    {
        public string Name { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId ObjectId { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId RulesStyleId { get; set; }
        public object SizeDataRecord { get; set; }
    }
}
