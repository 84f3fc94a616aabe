// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcel, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcel
    {
        object AreaLabelStyle { get; set; }
        void GetBoundingBox(object bdPT1, object bdPt2);
        object GetUserDefinedPropertyValue(object name);
        string Name { get; set; }
        string ObjectID { get; set; }
        object ParcelLoops { get; set; }
        Autodesk.AECC.Interop.Land.AeccParcelStatistics Statistics { get; set; }
        string StyleName { get; set; }
    }
}
