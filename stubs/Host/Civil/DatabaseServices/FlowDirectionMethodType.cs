// Host stand-in: Autodesk.Civil.DatabaseServices.FlowDirectionMethodType, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public enum FlowDirectionMethodType
    {
        EndToStart,
        StartToEnd,
    }
}
