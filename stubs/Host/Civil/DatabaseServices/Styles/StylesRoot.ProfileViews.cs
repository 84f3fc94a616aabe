// Host stand-in: the marker styles, the profile view label styles and the general note label styles of a drawing
// (CivilDocument.Styles.MarkerStyles, .LabelStyles.ProfileViewLabelStyles.StationElevationLabelStyles,
// .LabelStyles.GeneralNoteLabelStyles), part of the civil add-on.
using System;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    public partial class MarkerStyle : StyleBase { }

    public sealed partial class StylesRoot
    {
        public StyleCollectionBase MarkerStyles => Of<MarkerStyle>();

        public sealed partial class LabelStylesRoot
        {
            public ProfileViewLabelStylesRoot ProfileViewLabelStyles => new ProfileViewLabelStylesRoot(r);
            public StyleCollectionBase GeneralNoteLabelStyles => r.Of<LabelStyle>(s => s.Kind == LabelStyleKind.GeneralNote);
        }

        /// <summary>The label styles of profile views.</summary>
        public sealed class ProfileViewLabelStylesRoot
        {
            private readonly StylesRoot r;
            internal ProfileViewLabelStylesRoot(StylesRoot root) { r = root; }
            public StyleCollectionBase StationElevationLabelStyles => r.Of<LabelStyle>(s => s.Kind == LabelStyleKind.ProfileViewStationElevation);
        }
    }
}

namespace Autodesk.Civil.DatabaseServices
{
    public partial class ProfilePVI
    {
        /// <summary>A changed PVI changes its profile.</summary>
        internal override System.Collections.Generic.IEnumerable<Autodesk.AutoCAD.DatabaseServices.DBObject> DrawnBy() { if (OwnerId.Target is Profile p) yield return p; }
    }
}
