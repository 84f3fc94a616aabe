// Host stand-in: Autodesk.AutoCAD.Runtime.IConfigurationSection, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.Runtime
{
    public partial interface IConfigurationSection
    {
        bool ContainsSubsection(string name);
        IConfigurationSection OpenSubsection(string name);
        object ReadProperty(string name, object defaultValue);
    }
}
