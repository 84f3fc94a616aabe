// Host stand-in: Autodesk.Civil.DatabaseServices.PartDataField, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class PartDataField
    {
        public string ContextString { get; set; }
        public string DataType { get; set; }
        public string Description { get; set; }
        public string Index { get; set; }
        public string Name { get; set; }
        public string Units { get; set; }
        public string Value { get; set; }
    }
}
