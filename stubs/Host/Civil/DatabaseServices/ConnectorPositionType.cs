// Host stand-in: Autodesk.Civil.DatabaseServices.ConnectorPositionType, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public enum ConnectorPositionType
    {
        End,
        EndConnectorPosition,
        Start,
        StartConnectorPosition,
    }
}
