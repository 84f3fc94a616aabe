// Host stand-in: Autodesk.Civil.DatabaseServices.ConnectorPositionType, part of the civil add-on: an end of a pipe.
namespace Autodesk.Civil.DatabaseServices
{
    public enum ConnectorPositionType
    {
        Start = 0,
        End = 1,
        StartConnectorPosition = Start,
        EndConnectorPosition = End,
    }
}
