// Host stand-in: Autodesk.Civil.StyleConflictResolverType, part of the civil add-on.
using System;

namespace Autodesk.Civil
{
    public enum StyleConflictResolverType
    {
        Override,
    }
}
