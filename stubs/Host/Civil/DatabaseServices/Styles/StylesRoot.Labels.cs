// Host stand-in: the label style collections of general segment and alignment labels (CivilDocument.Styles.LabelStyles),
// the LabelStyle objects of those kinds.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public sealed partial class StylesRoot
    {
        public sealed partial class LabelStylesRoot
        {
            public StyleCollectionBase GeneralCurveLabelStyles => r.Of<LabelStyle>(s => s.Kind == LabelStyleKind.GeneralCurve);
            public StyleCollectionBase GeneralLineLabelStyles => r.Of<LabelStyle>(s => s.Kind == LabelStyleKind.GeneralLine);
            public AlignmentLabelStylesRoot AlignmentLabelStyles => new AlignmentLabelStylesRoot(r);
        }

        /// <summary>The alignment label styles (station offset labels).</summary>
        public sealed class AlignmentLabelStylesRoot
        {
            private readonly StylesRoot r;
            internal AlignmentLabelStylesRoot(StylesRoot root) { r = root; }
            public StyleCollectionBase StationOffsetLabelStyles => r.Of<LabelStyle>(s => s.Kind == LabelStyleKind.AlignmentStationOffset);
        }
    }
}
