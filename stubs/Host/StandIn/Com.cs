// Host stand-in: the COM automation side of the host. Its application and documents are served by the
// same in-memory model as the managed side.
using Autodesk.AutoCAD.ApplicationServices;

namespace StandIn
{
    public static partial class Com
    {
        /// <summary>The automation application object.</summary>
        public static object Application => ComApplication.Instance;
        /// <summary>The automation document of a document.</summary>
        public static object DocumentOf(Document doc) => ComDocument.Of(doc);
    }

    public partial class ComApplication
    {
        public static ComApplication Instance { get; } = new ComApplication();
    }

    public partial class ComDocument
    {
        private static readonly System.Runtime.CompilerServices.ConditionalWeakTable<Document, ComDocument> map = new System.Runtime.CompilerServices.ConditionalWeakTable<Document, ComDocument>();
        private ComDocument(Document d) { Document = d; }
        public Document Document { get; }
        public static ComDocument Of(Document d) => d == null ? null : map.GetValue(d, x => new ComDocument(x));
    }
}

namespace StandIn
{
    /// <summary>A group of the automation settings tree; callers reach its children by late binding.</summary>
    public sealed class ComSettingsNode
    {
        private readonly System.Collections.Generic.Dictionary<string, object> children = new System.Collections.Generic.Dictionary<string, object>();
        internal ComSettingsNode(params (string name, object value)[] items) { foreach (var i in items) children[i.name] = i.value; }
        public object AmbientSettings => Child(nameof(AmbientSettings));
        public object ElevationSettings => Child(nameof(ElevationSettings));
        public object DistanceSettings => Child(nameof(DistanceSettings));
        public object GradeSlopeSettings => Child(nameof(GradeSlopeSettings));
        public object Precision => Child(nameof(Precision));
        public object Unit => Child(nameof(Unit));
        public object VolumeSettings => Child(nameof(VolumeSettings));
        private object Child(string n) => children.TryGetValue(n, out var v) ? v : throw new System.NotImplementedException(n);
    }

    public sealed class ComSettingValue
    {
        internal ComSettingValue(object value) { Value = value; }
        public object Value { get; }
    }

    /// <summary>The automation utility's plane geometry: angles from the X axis and polar points.</summary>
    public sealed class ComUtility : Autodesk.AutoCAD.Interop.AcadUtility
    {
        public double AngleFromXAxis(double[] from, double[] to) { var a = System.Math.Atan2(to[1] - from[1], to[0] - from[0]); return a < 0 ? a + 2 * System.Math.PI : a; }
        /// <summary>Writes a message on the command line.</summary>
        public void Prompt(string message) => CommandLine.Write(message);
        public double[] PolarPoint(double[] from, double angle, double distance) => new[] { from[0] + distance * System.Math.Cos(angle), from[1] + distance * System.Math.Sin(angle), from.Length > 2 ? from[2] : 0 };
    }
}
