// Host stand-in: Autodesk.Civil.DatabaseServices.ParcelAreaLabel, part of the civil add-on: the area label of a
// parcel; FeatureId (from Label) is the parcel.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbParcelFaceLabel", "AECC_PARCEL_FACE_LABEL")]
    public partial class ParcelAreaLabel : Label
    {
    }
}
