// Host stand-in: Autodesk.Civil.DatabaseServices.Label, part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Label : Entity
    {
        public object AnchorInfo { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId FeatureId { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId GetReferenceTextTarget(Autodesk.AutoCAD.DatabaseServices.ObjectId txt) { throw new NotImplementedException(); }
        public System.Collections.Generic.IEnumerable<Autodesk.AutoCAD.DatabaseServices.ObjectId> GetTextComponentIds() { throw new NotImplementedException(); }
        public string GetTextComponentOverride(Autodesk.AutoCAD.DatabaseServices.ObjectId textcompid) { throw new NotImplementedException(); }
        public bool IsTextComponentOverriden(Autodesk.AutoCAD.DatabaseServices.ObjectId textcompid) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.Geometry.Point3d LabelLocation { get; set; }
        public double RotationAngle { get; set; }
        public void SetTextComponentOverride(object compId, string newText) { throw new NotImplementedException(); }
    }
}
