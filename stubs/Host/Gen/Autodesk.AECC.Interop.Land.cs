using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccAlignment
    {
            double EndingStation { get; set; }
        object Entities { get; set; }
        void GetBoundingBox(object q_minPoint, object q_maxPoint);
        Autodesk.AutoCAD.Interop.Common.AcadLWPolyline GetLwPolyline();
        string Handle { get; set; }
        void Highlight(bool arg0);
        Autodesk.AECC.Interop.Land.AeccAlignmentLabels Labels();
        object Layer { get; set; }
        string Name { get; set; }
        string ObjectName { get; set; }
        void PointLocation(object startingStation, int arg1, double startingStation2, double startingOffset);
        object Profiles { get; set; }
        object ProfileViews { get; set; }
        double StartingStation { get; set; }
        void StationOffset(object x, object y, double sta, double offset);
        object Style { get; set; }
        string StyleName { get; set; }
    }
    public partial interface AeccAlignmentArc
    {
            double EndEasting { get; set; }
        double EndNorthing { get; set; }
        int Id { get; set; }
        double StartingStation { get; set; }
    }
    public enum AeccAlignmentEntityType
    {
            aeccArc,
        aeccSpiral,
        aeccTangent,
    }
    public partial interface AeccAlignmentLabels
    {
            double Count { get; set; }
        object this[int i] { get; }
    }
    public partial interface AeccAlignmentLabelStyles
    {
            object CurveLabelStyles { get; set; }
        object LineLabelStyles { get; set; }
        object SpiralLabelStyles { get; set; }
        object StationOffsetLabelStyles { get; set; }
        object TangentIntersectionLabelStyles { get; set; }
    }
    public partial interface AeccAlignments : System.Collections.IEnumerable
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccAlignment this[object l] { get; }
    }
    public partial interface AeccAlignmentSpiral
    {
            object Direction { get; set; }
        object EntityBefore { get; set; }
        int Id { get; set; }
        object Length { get; set; }
        object RadiusIn { get; set; }
        object RadiusOut { get; set; }
        double SPIEasting { get; set; }
        double SPINorthing { get; set; }
        object SpiralType { get; set; }
        double StartEasting { get; set; }
        double StartingStation { get; set; }
        double StartNorthing { get; set; }
    }
    public partial interface AeccAlignmentsSiteless : System.Collections.IEnumerable
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccAlignment this[object i] { get; }
    }
    public partial interface AeccAlignmentStyle
    {
            void Delete();
        object Name { get; set; }
    }
    public partial interface AeccAlignmentStyles
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccAlignmentStyle this[int i] { get; }
    }
    public partial interface AeccAlignmentTangent
    {
            double EndEasting { get; set; }
        double EndNorthing { get; set; }
        int Id { get; set; }
        double StartEasting { get; set; }
        double StartingStation { get; set; }
        double StartNorthing { get; set; }
    }
    public enum AeccAnchorLocationType
    {
            aeccAnchorBottomRight,
        aeccAnchorMiddleCenter,
        aeccAnchorTopRight,
    }
    public enum AeccAngleUnitType
    {
            aeccAngleUnitDegree,
        aeccAngleUnitGrad,
        aeccAngleUnitRadian,
    }
    public enum AeccBearingQuadrantType
    {
            aeccBearingQuadrantNorthEast,
    }
    public enum AeccCapitalizationType
    {
            aeccCapitalizationLowerCase,
        aeccCapitalizationTitleCaps,
        aeccCapitalizationUpperCase,
    }
    public partial interface AeccDatabase
    {
            Autodesk.AECC.Interop.Land.AeccFeatureLineStyle FeatureLineStyles(object value);
        Autodesk.AECC.Interop.Land.AeccProfileStyles LandProfileStyles { get; set; }
        object Layers();
        object ModelSpace { get; set; }
        System.Collections.Generic.IEnumerable<Autodesk.AECC.Interop.Land.AeccPointGroup> PointGroups { get; set; }
        System.Collections.Generic.IEnumerable<Autodesk.AECC.Interop.Land.AeccLabelStyle> PointLabelStyles { get; set; }
        object Points { get; set; }
        object Settings { get; set; }
        object Surfaces { get; set; }
        Autodesk.AECC.Interop.Land.AeccSurfaceStyle SurfaceStyles(int i = default);
    }
    public enum AeccDirectionType
    {
            aeccDirectionLongName,
        aeccDirectionLongNameSpaced,
        aeccDirectionShortName,
        aeccDirectionShortNameSpaced,
    }
    public enum AeccDrawingUnitType
    {
            aeccDrawingUnitFeet,
        aeccDrawingUnitMeters,
    }
    public partial interface AeccElevationRegion
    {
            int Color { get; set; }
        double MaximumElevation { get; set; }
        double MinimumElevation { get; set; }
    }
    public partial interface AeccElevationRegions : System.Collections.IEnumerable
    {
        object this[object index] { get; }
    }
    public partial interface AeccFeatureLineStyle
    {
    }
    public enum AeccFormatType
    {
            aeccFormatDecimal,
        aeccFormatDecimalDegreeMinuteSecond,
        aeccFormatDegreeMinuteSecond,
        aeccFormatDegreeMinuteSecondSpaced,
    }
    public enum AeccGeoEntityPosition
    {
            X,
        Y,
        Z,
    }
    public partial interface AeccLabelStyle
    {
            void Delete();
        object LabelProperties { get; set; }
        string Name();
        object TextComponents { get; set; }
    }
    public partial interface AeccLabelStyles : System.Collections.IEnumerable
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccLabelStyle this[int i] { get; }
    }
    public partial interface AeccLandFeatureLine
    {
            void Delete();
        void DeleteFeaturePoint(double[] prevInsertedPoint);
        string DisplayName { get; set; }
        double Get2dDistanceAtPoint(object searchPoint);
        double Get2dDistanceBetweenPoints(double[] lcLO1, double[] lcLO2);
        object GetBulgeAtPoint(double[] pt);
        double GetDeflectionAngleAtPoint(double[] coordsIn);
        double[] GetPoints(object aeccLandFeatureLinePointAll);
        string Handle { get; set; }
        void InsertFeaturePoint(double[] lcTargetData, object aeccLandFeatureLinePointPI);
        string Layer { get; set; }
        double Length2D { get; set; }
        object Linetype { get; set; }
        object LinetypeScale { get; set; }
        object Lineweight { get; set; }
        object Material { get; set; }
        object ObjectID { get; set; }
        double PIPointsCount { get; set; }
        void SetBulgeAtPoint(double[] lcLO1, double lcBulgeLeftArc);
        void SetElevationsFromOffsetSource(Autodesk.AECC.Interop.Land.AeccLandFeatureLine q_PointList);
        void SetPointElevation(double[] originalPoint);
        void SetPointsElevation(double[] lcFlatData);
        object TrueColor { get; set; }
        void Update();
    }
    public enum AeccLandFeatureLinePointType
    {
        aeccLandFeatureLinePointAll,
            aeccLandFeatureLinePointElevation,
        aeccLandFeatureLinePointPI,
    }
    public partial interface AeccLandFeatureLines
    {
            Autodesk.AECC.Interop.Land.AeccLandFeatureLine AddFromPolyline(object pline_name, object q_FeatureLineStyle);
        double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccLandFeatureLine this[int j] { get; }
    }
    public enum AeccMarkerDisplayType
    {
            aeccUseCustomMarker,
        aeccUseSymbolForMarker,
    }
    public enum AeccMeasurementType
    {
            aeccMeasurementBearings,
        aeccMeasurementNorthAzimuth,
        aeccMeasurementSouthAzimuth,
    }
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
    public partial interface AeccParcelLabelStyles
    {
            object AreaLabelStyles { get; set; }
    }
    public partial interface AeccParcelLoop : System.Collections.IEnumerable
    {
        object this[object index] { get; }
            double Count { get; set; }
    }
    public partial interface AeccParcelLoops : System.Collections.IEnumerable
    {
    }
    public partial interface AeccParcels : System.Collections.IEnumerable
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccParcel this[int l] { get; }
    }
    public partial interface AeccParcelSegment : System.Collections.IEnumerable
    {
            int Count { get; set; }
    }
    public partial interface AeccParcelSegmentCurve
    {
            double Bulge { get; set; }
        double EndX { get; set; }
        double EndY { get; set; }
        double EndZ { get; set; }
        Autodesk.AECC.Interop.Land.AeccParcelSegment ParcelSegment { get; set; }
        double StartX { get; set; }
        double StartY { get; set; }
        double StartZ { get; set; }
    }
    public partial interface AeccParcelSegmentElement
    {
            double EndX { get; set; }
        double EndY { get; set; }
        double EndZ { get; set; }
        Autodesk.AECC.Interop.Land.AeccParcelSegment ParcelSegment { get; set; }
        double StartX { get; set; }
        double StartY { get; set; }
        double StartZ { get; set; }
    }
    public partial interface AeccParcelSegmentLine
    {
            double EndX { get; set; }
        double EndY { get; set; }
        double EndZ { get; set; }
        Autodesk.AECC.Interop.Land.AeccParcelSegment ParcelSegment { get; set; }
        double StartX { get; set; }
        double StartY { get; set; }
        double StartZ { get; set; }
    }
    public partial interface AeccParcelStatistics
    {
            object Area { get; set; }
        object Perimeter { get; set; }
    }
    public partial interface AeccParcelStyle
    {
            void Delete();
        object Name { get; set; }
    }
    public partial interface AeccParcelStyles
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccParcelStyle this[int i] { get; }
    }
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
    public partial interface AeccPointDescriptionKey
    {
            string Format { get; set; }
        string Layer { get; set; }
        bool OverrideLayer { get; set; }
        bool OverridePointStyle { get; set; }
        bool OverrideScaleParameter { get; set; }
        string PointLabelStyle { get; set; }
        Autodesk.AECC.Interop.Land.IAeccPointStyle PointStyle { get; set; }
    }
    public partial interface AeccPointDescriptionKeySet
    {
            Autodesk.AECC.Interop.Land.AeccPointDescriptionKey Add(string tKey);
        Autodesk.AECC.Interop.Land.AeccPointDescriptionKey this[string tKey] { get; }
    }
    public partial interface AeccPointGroup
    {
            string Name { get; set; }
        object Points();
        object QueryBuilder { get; set; }
            object PointLabelStyle { get; set; }
        object PointStyle { get; set; }
    }
    public partial interface AeccPointGroups : System.Collections.IEnumerable
    {
            Autodesk.AECC.Interop.Land.AeccPointGroup Add(string pointGroupName);
        double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccPointGroup this[double iI] { get; }
    }
    public partial interface AeccPointLabelStyle
    {
    }
    public partial interface AeccPointLabelStyles
    {
        object this[object index] { get; }
    }
    public partial interface AeccPoints
    {
            Autodesk.AECC.Interop.Land.AeccPoint Add(double[] coord);
        double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccPoint Find(int ptNum);
        Autodesk.AECC.Interop.Land.AeccPoint this[object i] { get; }
    }
    public partial interface AeccPointStyle
    {
            void Delete();
        object MarkerType { get; set; }
        string Name { get; set; }
    }
    public partial interface AeccPointStyles : System.Collections.IEnumerable
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccPointStyle this[int i] { get; }
    }
    public partial interface AeccProfile
    {
            Autodesk.AECC.Interop.Land.AeccAlignment Alignment { get; set; }
        void Delete();
        object DisplayName { get; set; }
        double ElevationAt(double dStation);
        double EndingStation { get; set; }
        object Entities { get; set; }
        string Handle { get; set; }
        string Name { get; set; }
        object PVIs { get; set; }
        double StartingStation { get; set; }
        object Style { get; set; }
        object StyleName { get; set; }
        object Type { get; set; }
        void Update();
    }
    public partial interface AeccProfileCurveAsymmetric
    {
    }
    public partial interface aeccProfileCurveCircular
    {
            double EndElevation { get; set; }
        double EndStation { get; set; }
        double PVIElevation { get; set; }
        double PVIStation { get; set; }
        object Radius { get; set; }
        double StartElevation { get; set; }
        double StartStation { get; set; }
    }
    public partial interface AeccProfileCurveParabolic
    {
            double EndElevation { get; set; }
        double EndStation { get; set; }
        object Length { get; set; }
        double PVIElevation { get; set; }
        double PVIStation { get; set; }
        double StartElevation { get; set; }
        double StartStation { get; set; }
    }
    public enum AeccProfileEntityType
    {
            aeccProfileEntityCurveAsymmetricParabola,
        aeccProfileEntityCurveCircular,
        aeccProfileEntityCurveSymmetricParabola,
        aeccProfileEntityTangent,
    }
    public partial interface AeccProfilePVI
    {
            double Elevation { get; set; }
        double GradeIn { get; set; }
        double GradeOut { get; set; }
        double Station { get; set; }
    }
    public partial interface AeccProfilePVICurve
    {
            double CurveLength { get; set; }
        object Elevation { get; set; }
        object GradeIn { get; set; }
        object GradeOut { get; set; }
        object Station { get; set; }
        object VerticalCurveType { get; set; }
    }
    public partial interface AeccProfilePVICurveAsymmetric
    {
            double CurveLength { get; set; }
        object Elevation { get; set; }
        object GradeIn { get; set; }
        object GradeOut { get; set; }
        object Station { get; set; }
        object VerticalCurveType { get; set; }
        object VerticalLength1 { get; set; }
        object VerticalLength2 { get; set; }
    }
    public partial interface AeccProfilePVICurveCircular
    {
            double CurveLength { get; set; }
        object Elevation { get; set; }
        object GradeIn { get; set; }
        object GradeOut { get; set; }
        object Radius { get; set; }
        object Station { get; set; }
        object VerticalCurveType { get; set; }
    }
    public partial interface AeccProfilePVICurveParabolic
    {
            double CurveLength { get; set; }
        object Elevation { get; set; }
        object GradeIn { get; set; }
        object GradeOut { get; set; }
        double K { get; set; }
        object Radius { get; set; }
        object Station { get; set; }
        object VerticalCurveType { get; set; }
    }
    public enum AeccProfilePVICurveType
    {
            aeccAsymmetric,
        aeccParabola,
        aeccProfileArc,
        aeccProfileTangent,
    }
    public partial interface AeccProfilePVIs
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccProfilePVI this[int qLt_ii] { get; }
        Autodesk.AECC.Interop.Land.AeccProfilePVI ItemAt(double station, double elevation);
    }
    public partial interface AeccProfiles : System.Collections.IEnumerable
    {
            object Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccProfile this[int qLt_kk] { get; }
    }
    public partial interface AeccProfileStyle
    {
            string Name { get; set; }
    }
    public partial interface AeccProfileStyles : System.Collections.IEnumerable
    {
    }
    public partial interface aeccProfileTangent
    {
            double EndElevation { get; set; }
        double EndStation { get; set; }
        double StartElevation { get; set; }
        double StartStation { get; set; }
    }
    public enum AeccProfileType
    {
            aeccExistingGround,
        aeccFinishedGround,
    }
    public partial interface AeccProfileView
    {
            double ElevationMax { get; set; }
        double ElevationMin { get; set; }
        void FindXYAtStationAndElevation(object stationStart, object elevationMin, double @out, double out2);
        void GetBoundingBox(object minObj, object maxObj);
        string Name { get; set; }
        object ObjectID { get; set; }
        Autodesk.AECC.Interop.Land.AeccAlignment Parent { get; set; }
        double StationStart { get; set; }
        object Style { get; set; }
        double VerticalScale { get; set; }
    }
    public partial interface AeccProfileViews : System.Collections.IEnumerable
    {
            object Count { get; set; }
    }
    public partial interface AeccProfileViewStyle
    {
            string Name { get; set; }
    }
    public partial interface AeccSite
    {
            object Alignments { get; set; }
        string Name { get; set; }
        object Parcels { get; set; }
        object ParcelSegments { get; set; }
    }
    public partial interface AeccSites : System.Collections.IEnumerable
    {
            void Add(string arg0);
        double Count { get; set; }
        object this[int i] { get; }
            object Parcels { get; set; }
    }
    public partial interface AeccSurface
    {
            void Delete();
        double FindElevationAtXY(double updateX, double updateY);
        void GetBoundingBox(double[] dblLow, double[] dblHigh);
        string Handle { get; set; }
        string Name { get; set; }
        double[] OutputTriangles { get; set; }
        object Statistics { get; set; }
        string Style { get; set; }
        object SurfaceAnalysis { get; set; }
        object Type { get; set; }
    }
    public partial interface AeccSurfaceBreaklines
    {
            void AddStandardBreakline(Autodesk.AutoCAD.Interop.Common.AcadEntity[] ae, string arg1);
        double Count { get; set; }
        object this[long i] { get; }
        void Remove(int arg0);
            void AddStandardBreakline(object oEntities, string arg1, double arg2);
    }
    public partial interface AeccSurfaceContours
    {
            double Count { get; set; }
        object this[long i] { get; }
            void Add(Autodesk.AutoCAD.Interop.Common.AcadObject[] acObjArray, string name, int arg2, int arg3, int arg4, int arg5);
    }
    public partial interface AeccSurfaces : System.Collections.IEnumerable
    {
            Autodesk.AECC.Interop.Land.AeccTinSurface AddTinSurface(Autodesk.AECC.Interop.Land.AeccTinCreationData tinData);
        Autodesk.AECC.Interop.Land.AeccSurface AddTinVolumeSurface(Autodesk.AECC.Interop.Land.AeccTinVolumeCreationData oAeccSurfaceVolCriData);
        double Count { get; set; }
        object this[object i] { get; }
            void Remove(string text);
    }
    public partial interface AeccSurfaceStyle
    {
            void Delete();
        object Name { get; set; }
            double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccSurfaceStyle this[int n] { get; }
    }
    public partial interface AeccSurfaceStyles
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Land.AeccSurfaceStyle this[int i] { get; }
    }
    public partial class AeccTinCreationData
    {
            public string BaseLayer { get; set; }
        public string Description { get; set; }
        public string Layer { get; set; }
        public string Name { get; set; }
        public string Style { get; set; }
    }
    public partial interface AeccTinSurface
    {
            void AddPointMultiple(double[] outpts);
        object Boundaries { get; set; }
        Autodesk.AECC.Interop.Land.AeccSurfaceBreaklines Breaklines { get; set; }
        Autodesk.AECC.Interop.Land.AeccSurfaceContours Contours { get; set; }
        void Delete();
        object[] ExtractBorder(int arg0);
        double FindElevationAtXY(object x, object y);
        void GetBoundingBox(object pnt1, object pnt2);
        string Name { get; set; }
        object OutputTriangles { get; set; }
        void PasteSurface(Autodesk.AECC.Interop.Land.AeccTinSurface oAeccTinSurfTwo);
        object PointFiles { get; set; }
        object PointGroups { get; set; }
        void Rebuild();
        object SampleElevations(double arg0, double arg1, double arg2, double arg3);
        object Statistics { get; set; }
        void Update();
    }
    public partial class AeccTinVolumeCreationData
    {
            public string BaseLayer { get; set; }
        public object BaseSurface { get; set; }
        public object ComparisonSurface { get; set; }
        public string Description { get; set; }
        public string Layer { get; set; }
        public string Name { get; set; }
        public object Style { get; set; }
    }
    public partial interface AeccTinVolumeSurface
    {
            void Delete();
        double OutputTriangles { get; set; }
        void Rebuild();
        object Statistics { get; set; }
        void Update();
    }
    public partial interface AeccUserDefinedProperty
    {
            string Name { get; set; }
    }
    public partial interface AeccUserDefinedPropertyClassification
    {
            object Name { get; set; }
        Autodesk.AECC.Interop.Land.AeccUserDefinedProperty UserDefinedProperties(int i);
    }
    public partial interface IAeccDatabase
    {
            Autodesk.AECC.Interop.Land.AeccAlignmentLabelStyles AlignmentLabelStyles { get; set; }
        Autodesk.AECC.Interop.Land.AeccAlignmentStyles AlignmentStyles();
        Autodesk.AECC.Interop.Land.AeccParcelLabelStyles ParcelLabelStyles();
        Autodesk.AECC.Interop.Land.AeccParcelStyles ParcelStyles();
        Autodesk.AECC.Interop.Land.AeccUserDefinedPropertyClassification ParcelUserDefinedPropertyClassifications(int j);
        Autodesk.AECC.Interop.Land.AeccPointGroups PointGroups { get; set; }
        Autodesk.AECC.Interop.Land.AeccLabelStyles PointLabelStyles { get; set; }
        Autodesk.AECC.Interop.Land.AeccPoints Points { get; set; }
        Autodesk.AECC.Interop.Land.AeccPointStyles PointStyles { get; set; }
        Autodesk.AECC.Interop.Land.AeccSites Sites(int arg0);
        Autodesk.AECC.Interop.Land.AeccSurfaces Surfaces { get; set; }
        Autodesk.AECC.Interop.Land.AeccSurfaceStyles SurfaceStyles();
            object ModelSpace { get; set; }
    }
    public enum AeccAlignmentSpiralDirectionType
    {
            aeccAlignmentSpiralDirectionRight,
    }
    public enum AeccBoundaryType
    {
            aeccBoundaryDataClip,
        aeccBoundaryOuter,
    }
    public enum AeccCoordinateUnitType
    {
            aeccCoordinateUnitCentimeter,
        aeccCoordinateUnitFoot,
        aeccCoordinateUnitInch,
        aeccCoordinateUnitMeter,
        aeccCoordinateUnitYard,
    }
    public enum AeccGraphDirectionType
    {
            aeccRightToLeft,
    }
}
