// Host stand-in: Autodesk.Civil.DatabaseServices.ViewFrame, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class ViewFrame
    {
        public bool IsReferenceObject { get; set; }
        public string Name { get; set; }
    }
}
