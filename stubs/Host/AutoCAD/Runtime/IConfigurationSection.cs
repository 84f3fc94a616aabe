// Host stand-in: Autodesk.AutoCAD.Runtime.IConfigurationSection, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.Runtime
{
    public partial interface IConfigurationSection
    {
        bool ContainsSubsection(string user_subsection);
        Autodesk.AutoCAD.Runtime.IConfigurationSection OpenSubsection(string user_subsection);
        object ReadProperty(string sharedPartPropString, string arg1);
    }
}
