// Host stand-in: Autodesk.Civil.DatabaseServices.Corridor, part of the civil add-on: a corridor of baselines
// (Baseline objects it owns), each along an alignment and profile, with regions (BaselineRegion) holding the
// assemblies applied at stations (AppliedAssembly). Its feature lines join the points of one code from station
// to station. The COM face (AeccCorridor, AeccBaseline, feature lines) is served by the same objects.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Roadway;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbCorridor", "AECC_CORRIDOR")]
    public partial class Corridor : Entity, AeccCorridor
    {
        public string Name { get; set; } = "";
        public IEnumerable<Baseline> Baselines => IsNewObject ? new List<Baseline>() : Database.OwnedBy(ObjectId).OfType<Baseline>().ToList();

        AeccBaselines AeccCorridor.Baselines => new StandIn.ComBaselines(Baselines);
        /// <summary>The codes of the corridor's points, in order of first use.</summary>
        IEnumerable<AeccFeatureLineCodeInfo> AeccCorridor.FeatureLineCodeInfos =>
            Baselines.SelectMany(b => b.FeatureLineGroups()).Select(g => g.CodeName).Distinct(StringComparer.OrdinalIgnoreCase).Select(c => new StandIn.ComFeatureLineCode(c)).ToList();
    }
}
