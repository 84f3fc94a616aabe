// Host stand-in: Autodesk.Civil.DatabaseServices.FlowDirectionMethodType, part of the civil add-on: how a pipe's
// flow is set.
namespace Autodesk.Civil.DatabaseServices
{
    public enum FlowDirectionMethodType
    {
        StartToEnd = 0,
        EndToStart = 1,
        Bidirectional = 2,
    }
}
