using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public enum BandSetItemType
    {
            PipeNetworkProfile,
    }
    public partial class LabelStyleReferenceTextComponent
    {
            public object General { get; set; }
    }
    public partial class LabelStyleTextComponent
    {
            public object General { get; set; }
        public string Name { get; set; }
        public object ObjectId { get; set; }
        public object Text { get; set; }
    }
    public partial class PartSize
    {
            public string Name { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId ObjectId { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId RulesStyleId { get; set; }
        public object SizeDataRecord { get; set; }
    }
    public partial class PressurePipeStyleCollection : StyleCollectionBase
    {
            public Autodesk.AutoCAD.DatabaseServices.ObjectId Item(string styleName) { throw new NotImplementedException(); }
    }
    public partial class ProfileViewBandItem
    {
    }
    public partial class ProfileViewBandItemCollection : System.Collections.IEnumerable
    {
        public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
    }
    public partial class ProfileViewStyle : StyleBase
    {
            public object GraphStyle { get; set; }
    }
    public partial class StyleBase : Autodesk.AutoCAD.DatabaseServices.DBObject
    {
            public object Name { get; set; }
    }
    public partial class StyleCollectionBase : System.Collections.IEnumerable
    {
        public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
    }
    public enum SurfaceDisplayStyleType
    {
            Boundary,
        Directions,
        Elevations,
        Gridded,
        MajorContour,
        MinorContour,
        Points,
        SlopeArrows,
        Slopes,
        Triangles,
        UserContours,
        Watersheds,
    }
    public partial class SurfaceStyle : StyleBase
    {
            public object GetDisplayStylePlan(object boundary) { throw new NotImplementedException(); }
    }
}
