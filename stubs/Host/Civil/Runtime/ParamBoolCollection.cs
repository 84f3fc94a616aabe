// Host stand-in: Autodesk.Civil.Runtime.ParamBoolCollection, part of the civil add-on.
using System;

namespace Autodesk.Civil.Runtime
{
    public partial class ParamBoolCollection
    {
        public object this[object index] { get { throw new NotImplementedException(); } }
        public double Count { get; set; }
    }
}
