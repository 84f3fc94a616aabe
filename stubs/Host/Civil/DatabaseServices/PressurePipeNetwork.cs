// Host stand-in: Autodesk.Civil.DatabaseServices.PressurePipeNetwork, part of the civil add-on: a named pressure
// network; its pipes, fittings and appurtenances are the parts whose NetworkId is the network.
using System;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbPressurePipeNetwork", "AECC_PRESSURE_PIPE_NETWORK")]
    public partial class PressurePipeNetwork : Entity
    {
        public string Name { get; set; } = "";
        public ObjectIdCollection GetPipeIds() => PartsOf<PressurePipe>();
        public ObjectIdCollection GetFittingIds() => PartsOf<PressureFitting>();
        public ObjectIdCollection GetAppurtenanceIds() => PartsOf<PressureAppurtenance>();
        private ObjectIdCollection PartsOf<T>() where T : PressurePart =>
            new ObjectIdCollection(Database.Live<T>().Where(p => p.NetworkId == ObjectId).OrderBy(p => p.ObjectId.OldId).Select(p => p.ObjectId).ToArray());
    }
}
