// Host stand-in: Autodesk.Civil.DatabaseServices.CatchmentLabel, part of the civil add-on: a label of a catchment
// (FeatureId) whose text fields show the catchment's properties.
using System;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.Civil.DatabaseServices
{
    [RXName("AeccDbCatchmentLabel", "AECC_CATCHMENT_LABEL")]
    public partial class CatchmentLabel : Label
    {
        internal override string Field(string name, LabelText.Format format) => (FeatureId.Target as Catchment)?.Field(name, format);
    }
}
