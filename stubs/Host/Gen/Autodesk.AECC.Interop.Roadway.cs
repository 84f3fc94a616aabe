using System;

namespace Autodesk.AECC.Interop.Roadway
{
    public partial interface AeccBaseline
    {
            object EndStation { get; set; }
        double[] GetSortedStations();
        Autodesk.AECC.Interop.Roadway.AeccBaselineFeatureLines MainBaselineFeatureLines { get; set; }
        object Profile { get; set; }
        object StartStation { get; set; }
    }
    public partial interface AeccBaselineFeatureLines
    {
            Autodesk.AECC.Interop.Roadway.AeccFeatureLinesCol FeatureLinesCol { get; set; }
    }
    public partial interface AeccBaselines
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Roadway.AeccBaseline this[int i] { get; }
    }
    public partial interface AeccCorridor
    {
            Autodesk.AECC.Interop.Roadway.AeccBaselines Baselines { get; set; }
        System.Collections.Generic.IEnumerable<Autodesk.AECC.Interop.Roadway.AeccFeatureLineCodeInfo> FeatureLineCodeInfos { get; set; }
        string Name { get; set; }
    }
    public partial interface AeccFeatureLine
    {
            string CodeName { get; set; }
        Autodesk.AECC.Interop.Roadway.AeccFeatureLinePoints FeatureLinePoints { get; set; }
    }
    public partial interface AeccFeatureLineCodeInfo
    {
            object CodeName { get; set; }
    }
    public partial interface AeccFeatureLinePoint
    {
            double Station { get; set; }
        double[] XYZ();
    }
    public partial interface AeccFeatureLinePoints
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Roadway.AeccFeatureLinePoint this[int l] { get; }
    }
    public partial interface AeccFeatureLines
    {
            double Count { get; set; }
        object FeatureLineCodeInfo { get; set; }
        Autodesk.AECC.Interop.Roadway.AeccFeatureLine this[int k] { get; }
    }
    public partial interface AeccFeatureLinesCol
    {
            double Count { get; set; }
        Autodesk.AECC.Interop.Roadway.AeccFeatureLines this[int j] { get; }
    }
}
