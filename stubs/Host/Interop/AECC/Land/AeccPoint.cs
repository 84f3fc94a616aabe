// Host stand-in: Autodesk.AECC.Interop.Land.AeccPoint, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccPoint
    {
        void Delete();
        double Easting { get; set; }
        double Elevation { get; set; }
        string FullDescription { get; set; }
        string Handle { get; set; }
        string LabelStyle { get; set; }
        string Layer { get; set; }
        double Location(int arg0);
        string Name { get; set; }
        double Northing { get; set; }
        double Number { get; set; }
        string RawDescription { get; set; }
        double Rotation { get; set; }
        string Style { get; set; }
        void Update();
        string StyleName { get; set; }
    }
}
