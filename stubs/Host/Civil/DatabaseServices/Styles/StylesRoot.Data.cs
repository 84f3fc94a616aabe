// Host stand-in: more style collections of a drawing (CivilDocument.Styles): marker styles, pressure pipe styles,
// general note and profile view station-elevation label styles; the survey label styles root holds no collection.
using System;
using System.Linq;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class MarkerStyle : StyleBase { }
    public partial class PressurePipeStyle : StyleBase { }

    public sealed partial class StylesRoot
    {
        public StyleCollectionBase MarkerStyles => Of<MarkerStyle>();
        public PressurePipeStyleCollection GetPressurePipeStyles() => new PressurePipeStyleCollection(() => db.Live<PressurePipeStyle>().Cast<StyleBase>().ToList());

        public sealed partial class LabelStylesRoot
        {
            public StyleCollectionBase GeneralNoteLabelStyles => r.Of<LabelStyle>(s => s.Kind == LabelStyleKind.GeneralNote);
            public ProfileViewLabelStylesRoot ProfileViewLabelStyles => new ProfileViewLabelStylesRoot(r);
            public SurveyLabelStylesRoot GetSurveyLabelStyles() => new SurveyLabelStylesRoot();
        }

        public sealed class ProfileViewLabelStylesRoot
        {
            private readonly StylesRoot r;
            internal ProfileViewLabelStylesRoot(StylesRoot root) { r = root; }
            public StyleCollectionBase StationElevationLabelStyles => r.Of<LabelStyle>(s => s.Kind == LabelStyleKind.ProfileViewStationElevation);
        }

        /// <summary>The survey label styles: the stand-in has no survey objects, so no collection of them.</summary>
        public sealed class SurveyLabelStylesRoot { }
    }
}
