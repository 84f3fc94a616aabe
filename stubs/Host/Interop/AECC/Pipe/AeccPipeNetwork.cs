// Host stand-in: the pipe network collections of the civil add-on's COM automation (AeccPipeNetwork, its pipes
// and structures, the networks of a document); served by Autodesk.Civil.DatabaseServices.Network and StandIn lists.
using System.Collections;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPipeNetwork
    {
        string Name { get; set; }
        AeccPipes Pipes { get; }
        AeccStructures Structures { get; }
        AeccPartList ReferencePartList { get; }
        string Handle { get; }
        long ObjectID { get; }
    }

    public partial interface AeccPipes : IEnumerable
    {
        int Count { get; }
        AeccPipe Item(object index);
    }

    public partial interface AeccStructures : IEnumerable
    {
        int Count { get; }
        AeccStructure Item(object index);
    }

    public partial interface IAeccPipeNetworks : IEnumerable
    {
        int Count { get; }
        AeccPipeNetwork Item(object index);
    }

    public partial interface AeccPipeNetworks : IAeccPipeNetworks
    {
    }
}
