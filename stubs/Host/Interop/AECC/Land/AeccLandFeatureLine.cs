// Host stand-in: Autodesk.AECC.Interop.Land.AeccLandFeatureLine, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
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
}
