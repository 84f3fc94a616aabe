// Host stand-in: Autodesk.Civil.DatabaseServices.StructureLabel, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class StructureLabel : Label
    {
        public bool CanRotate => true;
    }
}
