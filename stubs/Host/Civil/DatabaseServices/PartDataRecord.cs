// Host stand-in: Autodesk.Civil.DatabaseServices.PartDataRecord, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class PartDataRecord
    {
        public object GetAllDataFields() { throw new NotImplementedException(); }
        public Autodesk.Civil.DatabaseServices.PartDataField GetDataFieldBy(object name) { throw new NotImplementedException(); }
    }
}
