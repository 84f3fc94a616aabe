// Host stand-in: Autodesk.Gis.Map.Project.AttachedDrawing, part of the map add-on: a drawing attached to the
// project of a drawing, saved in that drawing as its file path (relative paths from the drawing's folder).
using System;
using System.IO;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Gis.Map.Project
{
    public partial class AttachedDrawing : DBObject
    {
        /// <summary>The attached drawing's file.</summary>
        public string Path { get; set; } = "";

        /// <summary>The object-data tables defined in the attached drawing's file.</summary>
        public System.Collections.Specialized.StringCollection GetTableList(Autodesk.Gis.Map.Constants.TableType tableType)
        {
            var names = new System.Collections.Specialized.StringCollection();
            if (tableType != Autodesk.Gis.Map.Constants.TableType.LinkTemplate) names.AddRange(ReadTables().Select(t => t.Name).ToArray());
            return names;
        }

        /// <summary>The tables of the attached drawing's file, read from it.</summary>
        internal System.Collections.Generic.List<Autodesk.Gis.Map.ObjectData.Table> ReadTables()
        {
            var path = DrawingFile.Normalize(Path);
            if (!System.IO.Path.IsPathRooted(path) && !string.IsNullOrEmpty(Database?.Filename)) path = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Database.Filename), path);
            var other = new Database(false, true);
            other.ReadDwgFile(path, FileShare.Read, true, "");
            return other.AllObjects.OfType<Autodesk.Gis.Map.ObjectData.Table>().Where(t => !t.IsErased).ToList();
        }
    }
}
