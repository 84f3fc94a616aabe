// Host stand-in: Autodesk.Civil.DatabaseServices.Corridor, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Corridor : Entity
    {
        public System.Collections.Generic.IEnumerable<Autodesk.Civil.DatabaseServices.Baseline> Baselines { get; set; }
    }
}
