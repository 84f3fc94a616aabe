// Host stand-in: Autodesk.Civil.DatabaseServices.StandardPointGroupQuery, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class StandardPointGroupQuery
    {
        public string IncludeFullDescriptions { get; set; }
        public string IncludeNumbers { get; set; }
        public string IncludeRawDescriptions { get; set; }
    }
}
