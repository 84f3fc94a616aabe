// Host stand-in: the COM automation face (AeccPoint) of Autodesk.Civil.DatabaseServices.CogoPoint, as the
// relationship code reads and writes points: position, elevation, raw description and number.
using System;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AECC.Interop.Land
{
    /// <summary>A new automation point (New AeccPoint) is a point not yet in a drawing.</summary>
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("5A1E3C2B-7D64-4F0E-9B8A-2C6D1E7F3A01"), System.Runtime.InteropServices.CoClass(typeof(Autodesk.Civil.DatabaseServices.CogoPoint))]
    public partial interface AeccPoint { }
}

namespace Autodesk.Civil.DatabaseServices
{
    [RXName("AeccDbCogoPoint", "AECC_COGO_POINT")]
    public partial class CogoPoint : AeccPoint
    {
        double AeccPoint.Easting { get => Easting; set => ComWrite(() => Easting = value); }
        double AeccPoint.Northing { get => Northing; set => ComWrite(() => Northing = value); }
        double AeccPoint.Elevation { get => Elevation; set => ComWrite(() => Elevation = value); }
        string AeccPoint.RawDescription { get => RawDescription ?? ""; set => ComWrite(() => RawDescription = value); }
        double AeccPoint.Number { get => Convert.ToDouble(PointNumber ?? 0); set => throw new InvalidOperationException("a point keeps its number"); }
        string AeccPoint.Handle { get => Handle.ToString(); set => throw new InvalidOperationException("Handle is read-only"); }
        string AeccPoint.Layer { get => Layer; set => ComWrite(() => Layer = value); }
        void AeccPoint.Delete() => Erase();
        void AeccPoint.Update() { }
        string AeccPoint.FullDescription { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        string AeccPoint.LabelStyle { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        double AeccPoint.Location(int arg0) => throw new NotImplementedException();
        string AeccPoint.Name { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        double AeccPoint.Rotation { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        string AeccPoint.Style { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        string AeccPoint.StyleName { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
    }
}
