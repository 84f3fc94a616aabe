// Host stand-in: external references of a drawing. An xref is a block table record whose PathName names
// another drawing file (relative paths from the host drawing's folder); resolving reads that file into a
// database of its own, and its xrefs in turn.
using System;
using System.IO;
using System.Linq;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Database
    {
        /// <summary>Reads the drawing of every xref block (again, unless onlyNew and already read).</summary>
        public void ResolveXrefs(bool useThreadEngine, bool doNewOnly) => ResolveXrefs(doNewOnly, new System.Collections.Generic.List<string> { Filename });

        /// <summary>Resolves, leaving unresolved an xref back to a drawing already on the chain (a circular reference).</summary>
        private void ResolveXrefs(bool doNewOnly, System.Collections.Generic.List<string> chain)
        {
            foreach (var btr in Live<BlockTableRecord>().Where(b => b.IsFromExternalReference))
            {
                if (doNewOnly && btr.XrefDatabase != null) continue;
                btr.XrefDatabase = null;
                var path = DrawingFile.Normalize(btr.PathName);
                if (!Path.IsPathRooted(path) && !string.IsNullOrEmpty(Filename)) path = Path.Combine(Path.GetDirectoryName(Filename), path);
                if (!File.Exists(path) || chain.Contains(Path.GetFullPath(path))) continue;
                var x = new Database(false, true);
                x.ReadDwgFile(path, FileShare.Read, true, "");
                x.ResolveXrefs(doNewOnly, new System.Collections.Generic.List<string>(chain) { x.Filename });
                btr.XrefDatabase = x;
            }
        }

        /// <summary>The tree of this drawing's xrefs: the root is this drawing; a resolved xref leads on to its own.</summary>
        public XrefGraph GetHostDwgXrefGraph(bool includeGhosts)
        {
            var root = new XrefGraphNode { Name = Path.GetFileNameWithoutExtension(Filename), Database = this, XrefStatus = XrefStatus.NotAnXref };
            AddXrefNodes(root, this);
            return new XrefGraph(root);
        }

        private static void AddXrefNodes(GraphNode parent, Database db)
        {
            foreach (var btr in db.Live<BlockTableRecord>().Where(b => b.IsFromExternalReference))
            {
                var node = new XrefGraphNode { Name = btr.Name, BlockTableRecordId = btr.ObjectId, Database = btr.XrefDatabase, XrefStatus = btr.XrefDatabase != null ? XrefStatus.Resolved : XrefStatus.FileNotFound };
                parent.outgoing.Add(node);
                if (btr.XrefDatabase != null) AddXrefNodes(node, btr.XrefDatabase);
            }
        }
    }

    public partial class BlockTableRecord
    {
        /// <summary>Stand-in only: the referenced drawing, once resolved.</summary>
        internal Database XrefDatabase;
    }
}
