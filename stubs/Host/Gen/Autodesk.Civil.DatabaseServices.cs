using System;

namespace Autodesk.Civil.DatabaseServices
{
    public partial class Alignment : Entity
    {
            public static Autodesk.AutoCAD.DatabaseServices.ObjectId Create(Autodesk.Civil.ApplicationServices.CivilDocument ceDoc, Autodesk.Civil.DatabaseServices.PolylineOptions polyOps, string alignmentName, string alignmentDescription, string alignmentStyleName, string alignmentLabelSet, string alignmentLayerName) { throw new NotImplementedException(); }
        public double EndingStation { get; set; }
        public System.Collections.IEnumerable GetProfileIds { get; set; }
        public System.Collections.Generic.IEnumerable<Autodesk.AutoCAD.DatabaseServices.ObjectId> GetProfileViewIds() { throw new NotImplementedException(); }
        public bool IsReferenceObject { get; set; }
        public string Name { get; set; }
        public void PointLocation(object staGB, double offset, double stationPointX, double stationPointY) { throw new NotImplementedException(); }
        public double StartingStation { get; set; }
        public void StationOffset(double x, double y, double stationAtManhole, double stationAtMh) { throw new NotImplementedException(); }
        public System.Collections.Generic.IEnumerable<Autodesk.Civil.DatabaseServices.SuperelevationCriticalStation> SuperelevationCriticalStations { get; set; }
            public string GetStationStringWithEquations(double station) { throw new NotImplementedException(); }
    }
    public partial class AppliedAssembly
    {
            public System.Collections.Generic.IEnumerable<Autodesk.Civil.DatabaseServices.CalculatedLink> GetLinksByCode(string pointCodeName) { throw new NotImplementedException(); }
        public System.Collections.Generic.IEnumerable<Autodesk.Civil.DatabaseServices.CalculatedPoint> GetPointsByCode(string pointCodeName) { throw new NotImplementedException(); }
    }
    public partial class Baseline
    {
            public object AlignmentId { get; set; }
        public System.Collections.Generic.IEnumerable<Autodesk.Civil.DatabaseServices.BaselineRegion> BaselineRegions { get; set; }
    }
    public partial class BaselineRegion
    {
            public System.Collections.Generic.IEnumerable<Autodesk.Civil.DatabaseServices.AppliedAssembly> AppliedAssemblies { get; set; }
    }
    public partial class CalculatedLink
    {
            public System.Collections.Generic.IEnumerable<Autodesk.Civil.DatabaseServices.CalculatedPoint> CalculatedPoints { get; set; }
    }
    public partial class CalculatedPoint
    {
            public Autodesk.AutoCAD.Geometry.Point3d StationOffsetElevationToBaseline { get; set; }
    }
    public partial class Catchment : Entity
    {
            public object GetAvailableCatchmentLabelIds { get; set; }
        public string Name { get; set; }
    }
    public partial class CatchmentLabel : Label
    {
            public object GetTextComponentIds() { throw new NotImplementedException(); }
        public string GetTextComponentOverride(object arg0) { throw new NotImplementedException(); }
        public void SetTextComponentOverride(object arg0, string oldLabelTextOverrideOfInterestVal) { throw new NotImplementedException(); }
    }
    public partial class CogoPoint : Entity
    {
            public double Easting { get; set; }
        public double Elevation { get; set; }
        public string FullDescription { get; set; }
        public object GetUDPValue(object aString) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.Geometry.Point3d LabelLocation { get; set; }
        public double LabelRotation { get; set; }
        public object Latitude { get; set; }
        public Autodesk.AutoCAD.Geometry.Point3d Location { get; set; }
        public object Longitude { get; set; }
        public double Northing { get; set; }
        public object PointNumber { get; set; }
        public string RawDescription { get; set; }
    }
    public partial class CogoPointCollection : System.Collections.IEnumerable
    {
        public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
            public Autodesk.AutoCAD.DatabaseServices.ObjectId GetPointByPointNumber(uint pNum) { throw new NotImplementedException(); }
            public Autodesk.AutoCAD.DatabaseServices.ObjectId Add(Autodesk.AutoCAD.Geometry.Point3d arg0, string description, bool arg2) { throw new NotImplementedException(); }
    }
    public enum ConnectorPositionType
    {
            End,
        EndConnectorPosition,
        Start,
        StartConnectorPosition,
    }
    public partial class Corridor : Entity
    {
            public System.Collections.Generic.IEnumerable<Autodesk.Civil.DatabaseServices.Baseline> Baselines { get; set; }
    }
    public enum DomainType
    {
            Pipe,
        Structure,
    }
    public partial class Entity : Autodesk.AutoCAD.DatabaseServices.Entity
    {
            public Autodesk.AutoCAD.DatabaseServices.ObjectId StyleId { get; set; }
    }
    public partial class FeatureLine : Entity
    {
            public static Autodesk.AutoCAD.DatabaseServices.ObjectId Create(string toString, Autodesk.AutoCAD.DatabaseServices.ObjectId objectId) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.Geometry.Point3d EndPoint { get; set; }
        public Autodesk.AutoCAD.Geometry.Point3d GetPointAtDist(double rdst) { throw new NotImplementedException(); }
        public void InsertElevationPoint(Autodesk.AutoCAD.Geometry.Point3d pt) { throw new NotImplementedException(); }
        public double Length2D { get; set; }
        public void SetPointElevation(int i, double arg1) { throw new NotImplementedException(); }
    }
    public partial class GeneralSegmentLabel : Label
    {
            public object FeatureId { get; set; }
        public object Ratio { get; set; }
            public bool Reversed { get; set; }
    }
    public partial interface ICommonLabel
    {
            object AnchorInfo { get; set; }
        Autodesk.AutoCAD.DatabaseServices.ObjectId GetReferenceTextTarget(Autodesk.AutoCAD.DatabaseServices.ObjectId txt);
        System.Collections.Generic.IEnumerable<Autodesk.AutoCAD.DatabaseServices.ObjectId> GetTextComponentIds { get; set; }
    }
    public partial interface ITerrainSurface
    {
            Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection ExtractContoursAt(double elevationLisp);
    }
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
    public partial class LabelGroup : Entity
    {
            public object FeatureId { get; set; }
        public object LabelType { get; set; }
            public System.Collections.IEnumerable SubEntities { get; set; }
    }
    public partial class Network : Entity
    {
            public void AddLinePipe(Autodesk.AutoCAD.DatabaseServices.ObjectId pipeFamilyId, Autodesk.AutoCAD.DatabaseServices.ObjectId pipeSizeId, Autodesk.AutoCAD.Geometry.LineSegment3d lineSegment, Autodesk.AutoCAD.DatabaseServices.ObjectId pipeObjId, bool arg4) { throw new NotImplementedException(); }
        public static Autodesk.AutoCAD.DatabaseServices.ObjectId Create(object activeDocument, string networkName) { throw new NotImplementedException(); }
        public System.Collections.Generic.IEnumerable<Autodesk.AutoCAD.DatabaseServices.ObjectId> GetStructureIds() { throw new NotImplementedException(); }
        public bool IsReferenceObject { get; set; }
        public string Name { get; set; }
        public string StructureNameTemplate { get; set; }
    }
    public partial class NoteLabel : Label
    {
            public static Autodesk.AutoCAD.DatabaseServices.ObjectId Create(Autodesk.AutoCAD.Geometry.Point3d lblPt, Autodesk.AutoCAD.DatabaseServices.ObjectId genNoteLblStyleObjId, Autodesk.AutoCAD.DatabaseServices.ObjectId @null) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetTextComponentIds() { throw new NotImplementedException(); }
        public void SetTextComponentOverride(Autodesk.AutoCAD.DatabaseServices.ObjectId arg0, string lblOverride) { throw new NotImplementedException(); }
    }
    public partial class Parcel : Entity
    {
            public double Area { get; set; }
        public string Name() { throw new NotImplementedException(); }
    }
    public partial class ParcelAreaLabel : Label
    {
            public Autodesk.AutoCAD.DatabaseServices.ObjectId FeatureId { get; set; }
    }
    public partial class ParcelSegment : Entity
    {
            public void Explode(Autodesk.AutoCAD.DatabaseServices.DBObjectCollection objColl) { throw new NotImplementedException(); }
    }
    public partial class Part : Entity
    {
            public void AddToProfileView(Autodesk.AutoCAD.DatabaseServices.ObjectId p) { throw new NotImplementedException(); }
        public object PartData { get; set; }
        public object PartType { get; set; }
    }
    public enum PartContextType
    {
            PipeInnerDiameter,
        PipeInnerHeight,
        PipeInnerWidth,
        StructInnerDiameter,
        StructInnerLength,
        StructInnerWidth,
    }
    public partial class PartDataField
    {
            public string ContextString { get; set; }
        public string DataType { get; set; }
        public string Description { get; set; }
        public string Index { get; set; }
        public string Name { get; set; }
        public string Units { get; set; }
        public string Value { get; set; }
    }
    public partial class PartDataRecord
    {
            public object GetAllDataFields() { throw new NotImplementedException(); }
        public Autodesk.Civil.DatabaseServices.PartDataField GetDataFieldBy(object name) { throw new NotImplementedException(); }
    }
    public partial class PartFamily : Autodesk.AutoCAD.DatabaseServices.DBObject
    {
        public object this[object index] { get { throw new NotImplementedException(); } }
            public object Domain { get; set; }
        public string Name { get; set; }
        public double PartSizeCount { get; set; }
    }
    public partial class PartsList : Autodesk.AutoCAD.DatabaseServices.DBObject
    {
            public Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetPartFamilyIdsByDomain(object pipe) { throw new NotImplementedException(); }
        public string Name { get; set; }
    }
    public partial class PartsListCollection : System.Collections.IEnumerable
    {
        public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
    }
    public enum PartSubEntityType
    {
            Curve,
    }
    public enum PartType
    {
            NullStructure,
        Pipe,
        StormInletOutletStructure,
        StormJunctionStructure,
        StructNull,
    }
    public partial class Pipe : Part
    {
            public void AddToProfileView(Autodesk.AutoCAD.DatabaseServices.ObjectId profViewId) { throw new NotImplementedException(); }
        public void AdjustEndpoint(Autodesk.Civil.DatabaseServices.ConnectorPositionType pipeEnd, Autodesk.Civil.DatabaseServices.PipeEndLocation locationPt, double subtractPoint) { throw new NotImplementedException(); }
        public void ApplyRules() { throw new NotImplementedException(); }
        public void ConnectToStructure(object end, Autodesk.AutoCAD.DatabaseServices.ObjectId breakStructObjId, bool arg2) { throw new NotImplementedException(); }
        public void Disconnect(object end) { throw new NotImplementedException(); }
        public double EndParam { get; set; }
        public Autodesk.AutoCAD.Geometry.Point3d EndPoint { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId EndStructureId { get; set; }
        public object FlowDirectionMethod { get; set; }
        public double FlowRate { get; set; }
        public Autodesk.AutoCAD.Geometry.Point3d GetClosestPointTo(Autodesk.AutoCAD.Geometry.Point3d pt) { throw new NotImplementedException(); }
        public double GetParamAtPoint(Autodesk.AutoCAD.Geometry.Point3d closestPointToWall) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.Geometry.Point3d GetPointAtParam(object existingPipeStrtR) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetProfileViewsDisplayingMe() { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.Geometry.Vector3d GetSecondDerivative(double currentStation) { throw new NotImplementedException(); }
        public double InnerDiameterOrWidth { get; set; }
        public double InnerHeight { get; set; }
        public object Length3DCenterToCenter { get; set; }
        public string Name { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId NetworkId { get; set; }
        public object NetworkName { get; set; }
        public double OuterDiameterOrWidth { get; set; }
        public Autodesk.Civil.DatabaseServices.PartDataRecord PartData { get; set; }
        public double Radius { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId RefSurfaceId { get; set; }
        public object RuleSetStyleId { get; set; }
        public double StartParam { get; set; }
        public Autodesk.AutoCAD.Geometry.Point3d StartPoint { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId StartStructureId { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId StyleId { get; set; }
        public object SubEntityType { get; set; }
        public void SwapPartFamilyAndSize(Autodesk.AutoCAD.DatabaseServices.ObjectId familyObjId, Autodesk.AutoCAD.DatabaseServices.ObjectId objId) { throw new NotImplementedException(); }
    }
    public enum PipeEndLocation
    {
            Center,
        Inside,
        OuterCrown,
        Outside,
    }
    public partial class PointGroup : Autodesk.AutoCAD.DatabaseServices.DBObject
    {
            public object GetPointNumbers { get; set; }
        public void SetQuery(Autodesk.Civil.DatabaseServices.StandardPointGroupQuery cpq) { throw new NotImplementedException(); }
        public void Update() { throw new NotImplementedException(); }
    }
    public partial class PointGroupCollection : System.Collections.IEnumerable
    {
        public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
            public Autodesk.AutoCAD.DatabaseServices.ObjectId Add(string ptGroupName) { throw new NotImplementedException(); }
        public bool Contains(string ptGroupName) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId Item(string ptGroupName) { throw new NotImplementedException(); }
    }
    public partial class PolylineOptions
    {
            public bool AddCurvesBetweenTangents { get; set; }
        public bool EraseExistingEntities { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId PlineId { get; set; }
    }
    public partial class PressureAppurtenance : Entity
    {
            public object Description { get; set; }
        public object Location { get; set; }
        public object Name { get; set; }
        public object NetworkName { get; set; }
        public object PartDescription { get; set; }
        public object Position { get; set; }
        public object StyleName { get; set; }
    }
    public partial class PressureFitting : Entity
    {
            public object Description { get; set; }
        public object Location { get; set; }
        public object Material { get; set; }
        public object Name() { throw new NotImplementedException(); }
        public object NetworkName { get; set; }
        public object PartDescription { get; set; }
        public object Position { get; set; }
        public object StyleName { get; set; }
    }
    public partial class PressurePipe : Entity
    {
            public double Bulge { get; set; }
        public object Description { get; set; }
        public double EndElevation { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId EndPartId { get; set; }
        public Autodesk.AutoCAD.Geometry.Point3d EndPoint { get; set; }
        public System.Collections.IEnumerable GetVerticalSegments { get; set; }
        public bool HasVerticalSegments { get; set; }
        public double InnerDiameter { get; set; }
        public void IntersectWith(Autodesk.AutoCAD.DatabaseServices.Line locLine, object extendArgument, Autodesk.AutoCAD.Geometry.Point3dCollection collectionOfIntersectionPts, System.IntPtr zero, System.IntPtr zero4) { throw new NotImplementedException(); }
        public bool IsCurvePipe(Autodesk.AutoCAD.Geometry.Point3d arcPt) { throw new NotImplementedException(); }
        public object Material { get; set; }
        public string Name() { throw new NotImplementedException(); }
        public object NetworkName { get; set; }
        public object OuterDiameter { get; set; }
        public object PartDescription { get; set; }
        public object Slope { get; set; }
        public double StartElevation { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId StartPartId { get; set; }
        public Autodesk.AutoCAD.Geometry.Point3d StartPoint { get; set; }
        public object StyleName { get; set; }
        public object WallThickness { get; set; }
    }
    public partial class PressurePipeNetwork : Entity
    {
            public System.Collections.Generic.IEnumerable<Autodesk.AutoCAD.DatabaseServices.ObjectId> GetPipeIds { get; set; }
        public string Name { get; set; }
    }
    public partial class Profile : Entity
    {
            public Autodesk.AutoCAD.DatabaseServices.ObjectId AlignmentId { get; set; }
        public object DataSourceId { get; set; }
        public double ElevationAt(object sta14VC) { throw new NotImplementedException(); }
        public double EndingStation { get; set; }
        public object Entities { get; set; }
        public bool IsReferenceObject { get; set; }
        public string Name { get; set; }
        public object PVIs(int number) { throw new NotImplementedException(); }
        public double StartingStation { get; set; }
    }
    public partial class ProfileCircular : ProfileEntity
    {
            public object CurveType { get; set; }
        public double PVIStation { get; set; }
            public double HighLowPointStation { get; set; }
    }
    public partial class ProfileEntity
    {
            public double EndStation { get; set; }
        public object EntityAfter { get; set; }
        public object EntityId { get; set; }
        public object EntityType { get; set; }
        public double StartStation { get; set; }
    }
    public partial class ProfileParabolaAsymmetric : ProfileEntity
    {
            public object CurveType { get; set; }
        public double PVIStation { get; set; }
            public double HighLowPointStation { get; set; }
    }
    public partial class ProfileParabolaSymmetric : ProfileEntity
    {
            public object CurveType { get; set; }
        public double PVIStation { get; set; }
            public double HighLowPointStation { get; set; }
    }
    public partial class ProfilePVI
    {
            public double Elevation { get; set; }
        public double Station { get; set; }
        public object VerticalCurve { get; set; }
    }
    public partial class ProfileView : Entity
    {
            public object AlignmentId { get; set; }
        public object Bands { get; set; }
        public void FindXYAtStationAndElevation(double station, double elevation, double x, double y) { throw new NotImplementedException(); }
        public System.Collections.IEnumerable GraphOverrides { get; set; }
        public object StyleId { get; set; }
    }
    public partial class ProfileViewPart : Entity
    {
            public Autodesk.AutoCAD.DatabaseServices.ObjectId ModelPartId { get; set; }
    }
    public partial class SectionView : Entity
    {
            public double ElevationMax { get; set; }
        public double ElevationMin { get; set; }
        public bool IsElevationRangeAutomatic { get; set; }
        public bool IsOffsetRangeAutomatic { get; set; }
        public double OffsetLeft { get; set; }
        public double OffsetRight { get; set; }
    }
    public partial class Site : Autodesk.AutoCAD.DatabaseServices.DBObject
    {
            public object GetParcelIds { get; set; }
    }
    public partial class StandardPointGroupQuery
    {
            public string IncludeFullDescriptions { get; set; }
        public string IncludeNumbers { get; set; }
        public string IncludeRawDescriptions { get; set; }
    }
    public partial class StationElevationLabel : Label
    {
            public static object Create(Autodesk.AutoCAD.DatabaseServices.ObjectId objectId, Autodesk.AutoCAD.DatabaseServices.ObjectId labelBVCStyleObjId, Autodesk.AutoCAD.DatabaseServices.ObjectId labelBVCMarkerStyleObjId, double sta, object eleLoc) { throw new NotImplementedException(); }
        public object FeatureId { get; set; }
        public object LabelLocation { get; set; }
    }
    public partial class Structure : Part
    {
            public void ApplyRules() { throw new NotImplementedException(); }
        public object BoundingShape { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId ConnectedPipe(object i) { throw new NotImplementedException(); }
        public double ConnectedPipesCount { get; set; }
        public object InnerDiameterOrWidth { get; set; }
        public bool IsConnectedPipeFlowingIn(object i) { throw new NotImplementedException(); }
        public bool IsConnectedPipeFlowingOut(object i) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.Geometry.Point3d Location { get; set; }
        public string Name { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId NetworkId { get; set; }
        public string NetworkName { get; set; }
        public Autodesk.Civil.DatabaseServices.PartDataRecord PartData { get; set; }
        public object PartType { get; set; }
        public object RefAlignmentId { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId RefSurfaceId { get; set; }
        public double RimElevation { get; set; }
        public object RuleSetStyleId { get; set; }
        public object StyleId { get; set; }
        public double SumpElevation { get; set; }
        public void SwapPartFamilyAndSize(Autodesk.AutoCAD.DatabaseServices.ObjectId familyObjId, Autodesk.AutoCAD.DatabaseServices.ObjectId objId) { throw new NotImplementedException(); }
            public double InnerLength { get; set; }
    }
    public partial class StructureLabel : Label
    {
            public bool CanRotate { get; set; }
        public double RotationAngle { get; set; }
    }
    public partial class SuperelevationCriticalStation
    {
            public double GetSlope(Autodesk.Civil.SuperelevationCrossSegmentType segType) { throw new NotImplementedException(); }
        public double GetSmoothingLength(Autodesk.Civil.SuperelevationCrossSegmentType segType) { throw new NotImplementedException(); }
        public object IsGradeBreak(object leftOutLane) { throw new NotImplementedException(); }
        public object Station { get; set; }
        public object StationType { get; set; }
        public object TransitionDescription { get; set; }
    }
    public partial class Surface : Entity
    {
            public object FindElevationAtXY(object x, object y) { throw new NotImplementedException(); }
        public bool IsReferenceObject { get; set; }
        public string Name { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId StyleId { get; set; }
    }
    public partial class SurfaceElevationLabel : Label
    {
            public double AnchorMarkerRotationAngle { get; set; }
        public object AnchorMarkerStyleId { get; set; }
        public bool CanRotate { get; set; }
        public static Autodesk.AutoCAD.DatabaseServices.ObjectId Create(Autodesk.AutoCAD.DatabaseServices.ObjectId styleId, object location) { throw new NotImplementedException(); }
        public bool Dragged { get; set; }
        public object DraggedOffset { get; set; }
        public object FeatureId { get; set; }
        public static Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection GetAvailableSurfaceElevationLabelIds(Autodesk.AutoCAD.DatabaseServices.ObjectId surfaceLabelStyleId) { throw new NotImplementedException(); }
        public object GetRXClass() { throw new NotImplementedException(); }
        public System.Collections.Generic.IEnumerable<Autodesk.AutoCAD.DatabaseServices.ObjectId> GetTextComponentIds() { throw new NotImplementedException(); }
        public bool IsTextComponentOverriden(Autodesk.AutoCAD.DatabaseServices.ObjectId contentId) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.Geometry.Point3d LabelLocation { get; set; }
        public object LinetypeId { get; set; }
        public object Location { get; set; }
        public object Pinned { get; set; }
        public object Reversed { get; set; }
        public double RotationAngle { get; set; }
        public void SetTextComponentOverride(Autodesk.AutoCAD.DatabaseServices.ObjectId contentId, object value) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId StyleId { get; set; }
        public object StyleName { get; set; }
    }
    public partial class SurfaceSlopeLabel : Label
    {
            public static Autodesk.AutoCAD.DatabaseServices.ObjectId Create(Autodesk.AutoCAD.DatabaseServices.ObjectId objectId, Autodesk.AutoCAD.Geometry.Point2d arg1, Autodesk.AutoCAD.Geometry.Point2d arg2 = default) { throw new NotImplementedException(); }
        public object Dragged() { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId FeatureId { get; set; }
        public object GetRXClass { get; set; }
        public System.Collections.IEnumerable GetTextComponentIds() { throw new NotImplementedException(); }
        public bool IsTextComponentOverriden(Autodesk.AutoCAD.DatabaseServices.ObjectId arg0) { throw new NotImplementedException(); }
        public object LabelLocation { get; set; }
        public object Location { get; set; }
        public object Location2 { get; set; }
        public object Reversed { get; set; }
        public object SlopeLabelType { get; set; }
        public Autodesk.AutoCAD.DatabaseServices.ObjectId StyleId { get; set; }
        public object StyleName { get; set; }
    }
    public enum SurfaceSlopeLabelType
    {
            TwoPoint,
    }
    public partial class TinSurface : Surface
    {
            public void AddVertices(Autodesk.AutoCAD.Geometry.Point3dCollection pts3DCollection) { throw new NotImplementedException(); }
        public static object Create(string arg0, object first) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection ExtractBorder(object plan) { throw new NotImplementedException(); }
        public Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection ExtractContoursAt(double currElev) { throw new NotImplementedException(); }
        public double FindElevationAtXY(object x, object y) { throw new NotImplementedException(); }
        public object GetVerticesInsidePolylines(Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection boundaryLines2) { throw new NotImplementedException(); }
        public string Name { get; set; }
        public Autodesk.AutoCAD.Geometry.Point3dCollection SampleElevations(Autodesk.AutoCAD.DatabaseServices.ObjectId objectId) { throw new NotImplementedException(); }
    }
    public partial class TinSurfaceVertex
    {
            public object Location { get; set; }
    }
    public partial class UDP
    {
            public object Name { get; set; }
    }
    public partial class UDPBoolean : UDP
    {
    }
    public partial class UDPClassification
    {
            public System.Collections.Generic.IEnumerable<Autodesk.Civil.DatabaseServices.UDP> UDPs { get; set; }
    }
    public partial class UDPClassificationCollection : System.Collections.IEnumerable
    {
        public System.Collections.IEnumerator GetEnumerator() { throw new NotImplementedException(); }
    }
    public partial class UDPDouble : UDP
    {
    }
    public partial class UDPEnumeration : UDP
    {
    }
    public partial class UDPInteger : UDP
    {
    }
    public partial class UDPString : UDP
    {
    }
    public enum FlowDirectionMethodType
    {
            EndToStart,
        StartToEnd,
    }
    public partial class AlignmentVerticalGeometryPointLabelGroup
    {
            public object VerticalAlignment { get; set; }
    }
    public enum BoundingShapeType
    {
            Box,
        Cylinder,
        Sphere,
        Undefined,
    }
    public partial class LabelGroupSubEntity
    {
            public object AnchorInfo { get; set; }
    }
    public enum LabelType
    {
            AlignmentVerticalGeometryPointLabelGroup,
        ArcEntitiesGeometryPointLabelGroup,
        ArcEntitiesPob,
        ArcEntitiesPoi,
        ArcEntitiesPoT,
        ArcGeometryPoints,
        CurveDataTable,
        CurveEntitiesGeometryPointLabelGroup,
        CurveEntitiesPob,
        CurveEntitiesPoi,
        CurveEntitiesPot,
        CurveGeometryPoints,
        CurveIntersection,
        GeneralStationOffset,
        LineCurveIntersection,
        LineDataTable,
        PointOfIntersection,
        SegmentEndHi,
        SegmentEndLo,
        SegmentEndsHiLo,
        SegmentEndsHiLo2,
        SegmentSpiralCrossingPoint,
        SpiralDataTable,
        SpiralEntitiesGeometryPointLabelGroup,
        SpiralEntitiesHiLo,
        SpiralEntitiesHiPoint,
        SpiralEntitiesLoPoint,
        SpiralGeometryPoints,
        SpiralIntersection,
        SpiralLineIntersection,
        SpiralStartOrEnd,
        SpiralsToCurveCrossingPoint,
        SpiralsToReverseCurveCrossingPoint,
        StartOrEndCurveCrossingPoint,
        StartOrEndSpiralCrossingPoint,
        TangentEnd,
        TangentStart,
        TangentsToCurveCrossingPoint,
        TangentsToSpiralCrossingPoint,
        TangentToReverseCurveCrossingPoint,
        TangentToSpiralCrossingPoint,
    }
    public enum VerticalCurveType
    {
            Crest,
        Sag,
    }
    public partial class ViewFrame
    {
            public bool IsReferenceObject { get; set; }
        public string Name { get; set; }
    }
    public enum ProfileEntityType
    {
            Circular,
        ParabolaAsymmetric,
        ParabolaSymmetric,
        Tangent,
    }
}
