using System;

namespace Autodesk.Civil.Runtime
{
    public partial class ParamBoolCollection
    {
        public object this[object index] { get { throw new NotImplementedException(); } }
            public double Count { get; set; }
    }
    public partial class ParamDoubleCollection
    {
        public object this[object index] { get { throw new NotImplementedException(); } }
            public double Count { get; set; }
    }
    public partial class ParamLongCollection
    {
        public object this[object index] { get { throw new NotImplementedException(); } }
            public double Count { get; set; }
    }
    public partial class ParamStringCollection
    {
        public object this[object index] { get { throw new NotImplementedException(); } }
            public double Count { get; set; }
    }
}
