// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcel, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcel
    {
        object AreaLabelStyle { get; set; }
        void GetBoundingBox(ref object minPoint, ref object maxPoint);
        object GetUserDefinedPropertyValue(object name);
        string Name { get; set; }
        long ObjectID { get; }
        AeccParcelLoops ParcelLoops { get; }
        AeccParcelStatistics Statistics { get; }
        string StyleName { get; set; }
    }
}
