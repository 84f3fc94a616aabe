// Host stand-in: Autodesk.AECC.Interop.Land.AeccPoint, part of the civil add-on's COM automation; served by
// Autodesk.Civil.DatabaseServices.CogoPoint.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPoint
    {
        /// <summary>
        /// Declares the point members that callers use: coordinates, descriptions, layer, styles,
        /// Delete and Update.
        /// </summary>
        void Delete();
        double Easting { get; set; }
        double Elevation { get; set; }
        string FullDescription { get; }
        string Handle { get; }
        object LabelStyle { get; set; }
        string Layer { get; set; }
        double Location(int index);
        string Name { get; set; }
        double Northing { get; set; }
        int Number { get; set; }
        string RawDescription { get; set; }
        double Rotation { get; set; }
        string Style { get; set; }
        string StyleName { get; }
        void Update();
    }
}
