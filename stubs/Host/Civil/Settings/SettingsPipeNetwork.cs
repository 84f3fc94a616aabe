// Host stand-in: Autodesk.Civil.Settings.SettingsPipeNetwork, part of the civil add-on: the drawing's pipe network
// settings (the name templates of new structures and pipes, the slope precision), reached as
// CivilDocument.Settings.GetSettings(Of SettingsPipeNetwork)(); and the pipe settings of the COM settings root
// (its parts lists and ambient precisions).
using System;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices;

namespace Autodesk.Civil.Settings
{
    public partial class SettingsPipeNetwork : DBObject
    {
        public string StructureNameFormat { get; set; } = "Structure - (<[Next Counter(CP)]>)";
        public string PipeNameFormat { get; set; } = "Pipe - (<[Next Counter(CP)]>)";
        public GradeFormatType GradeFormat { get; set; } = GradeFormatType.Percent;
        public int GradePrecision { get; set; } = 2;
        public RoundingType GradeRounding { get; set; } = RoundingType.RoundNormal;
        public SignType GradeSign { get; set; } = SignType.SignNegativeParens;
        public NameFormats NameFormat => new NameFormats(this);
        /// <summary>The pipe grade's format, precision, rounding and sign.</summary>
        public GradeSettings Grade => new GradeSettings(this);
        public GradeSettings GradeSlope => new GradeSettings(this);

        public sealed class NameFormats
        {
            private readonly SettingsPipeNetwork s;
            internal NameFormats(SettingsPipeNetwork settings) { s = settings; }
            public Setting<string> Structure => new Setting<string>(() => s.StructureNameFormat, v => s.StructureNameFormat = v);
            public Setting<string> Pipe => new Setting<string>(() => s.PipeNameFormat, v => s.PipeNameFormat = v);
        }

        public sealed class GradeSettings
        {
            private readonly SettingsPipeNetwork s;
            internal GradeSettings(SettingsPipeNetwork settings) { s = settings; }
            public Setting<GradeFormatType> Format => new Setting<GradeFormatType>(() => s.GradeFormat, v => s.GradeFormat = v);
            public Setting<int> Precision => new Setting<int>(() => s.GradePrecision, v => s.GradePrecision = v);
            public Setting<RoundingType> Rounding => new Setting<RoundingType>(() => s.GradeRounding, v => s.GradeRounding = v);
            public Setting<SignType> Sign => new Setting<SignType>(() => s.GradeSign, v => s.GradeSign = v);
        }

        /// <summary>One setting, read and written through Value.</summary>
        public sealed class Setting<T>
        {
            private readonly Func<T> get; private readonly Action<T> set;
            internal Setting(Func<T> g, Action<T> s) { get = g; set = s; }
            public T Value { get => get(); set => set(value); }
        }
    }

    public partial class SettingsRoot : Autodesk.AECC.Interop.Pipe.AeccPipeSettingsRoot
    {
        Autodesk.AECC.Interop.Pipe.AeccPartLists Autodesk.AECC.Interop.Pipe.AeccPipeSettingsRoot.PartLists => new StandIn.ComPartLists(PartsCatalogue.Lists(db));
        object Autodesk.AECC.Interop.Pipe.AeccPipeSettingsRoot.PipeSettings => GeneralSettings;
    }
}
