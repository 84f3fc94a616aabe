// Host stand-in: Autodesk.Civil.DatabaseServices.CatchmentLabel, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class CatchmentLabel : Label
    {
        public object GetTextComponentIds() { throw new NotImplementedException(); }
        public string GetTextComponentOverride(object arg0) { throw new NotImplementedException(); }
        public void SetTextComponentOverride(object arg0, string oldLabelTextOverrideOfInterestVal) { throw new NotImplementedException(); }
    }
}
