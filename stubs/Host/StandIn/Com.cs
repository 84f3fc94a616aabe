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
