// Host stand-in: Autodesk.Civil.DatabaseServices.Styles.FeatureLineStyle, part of the civil add-on: a named
// feature line style (its COM face is AeccFeatureLineStyle).
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    [Autodesk.AutoCAD.Runtime.RXName("AeccDbFeatureLineStyle", "AECC_FEATURELINE_STYLE")]
    public partial class FeatureLineStyle : StyleBase, Autodesk.AECC.Interop.Land.AeccFeatureLineStyle { }
}
