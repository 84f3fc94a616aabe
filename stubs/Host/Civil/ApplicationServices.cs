// Host stand-in: the civil add-on's application and its document (the civil objects of a drawing).
using System.Runtime.CompilerServices;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.ApplicationServices
{
    public static partial class CivilApplication
    {
        /// <summary>The civil document of the active drawing.</summary>
        public static CivilDocument ActiveDocument => CivilDocument.GetCivilDocument(HostApplicationServices.WorkingDatabase);
    }

    public partial class CivilDocument
    {
        private static readonly ConditionalWeakTable<Database, CivilDocument> docs = new ConditionalWeakTable<Database, CivilDocument>();
        private CivilDocument(Database db) { Database = db; }
        /// <summary>The drawing database whose civil objects this document holds.</summary>
        public Database Database { get; }
        public static CivilDocument GetCivilDocument(Database db) => db == null ? null : docs.GetValue(db, d => new CivilDocument(d));
    }
}
