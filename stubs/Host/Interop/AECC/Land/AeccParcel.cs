// Host stand-in: Autodesk.AECC.Interop.Land.AeccParcel, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.Parcel.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccParcel
    {
        object AreaLabelStyle { get; set; }
        void GetBoundingBox(ref object minPoint, ref object maxPoint);
        object GetUserDefinedPropertyValue(object name);
        string Name { get; set; }
        string ObjectID { get; }
        object ParcelLoops { get; }
        Autodesk.AECC.Interop.Land.AeccParcelStatistics Statistics { get; }
        string StyleName { get; }
    }
}
