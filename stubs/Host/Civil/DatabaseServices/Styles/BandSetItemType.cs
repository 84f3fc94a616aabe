// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.BandSetItemType, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public enum BandSetItemType
    {
        PipeNetworkProfile,
    }
}
