// Host stand-in: Autodesk.AutoCAD.DatabaseServices.TableStyle, part of the CAD host: a table style with a text
// height and text style per cell style ("Title", "Header", "Data") and the cell margin. The drawing's current
// table style (Database.Tablestyle) is "Standard" in the named dictionary ACAD_TABLESTYLE, made on first use.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class TableStyle : DBObject
    {
        public string Name { get; set; } = "";
        public string Description { get; set; } = "";
        public double HorizontalCellMargin { get; set; } = 0.06;
        public double VerticalCellMargin { get; set; } = 0.06;
        [Persisted] internal Dictionary<string, double> TextHeights { get; set; } = new Dictionary<string, double>(StringComparer.OrdinalIgnoreCase) { ["Title"] = 0.25, ["Header"] = 0.18, ["Data"] = 0.18 };
        public double TextHeight(string cellStyle) => TextHeights.TryGetValue(cellStyle, out var h) ? h : 0.18;
        /// <summary>The text style of a cell style: the drawing's Standard text style.</summary>
        public ObjectId TextStyle(string cellStyle) => Database.Live<TextStyleTableRecord>().Where(t => t.Name == "Standard").Select(t => t.ObjectId).FirstOrDefault();
    }

    public partial class Database
    {
        private ObjectId tableStyle;
        /// <summary>The current table style; "Standard" (made when missing) until set.</summary>
        public ObjectId Tablestyle
        {
            get
            {
                if (!tableStyle.IsNull && !tableStyle.IsErased) return tableStyle;
                var nod = (DBDictionary)NamedObjectsDictionaryId.Target;
                if (!nod.Contains("ACAD_TABLESTYLE")) nod.SetAt("ACAD_TABLESTYLE", new DBDictionary());
                var dict = (DBDictionary)nod.GetAt("ACAD_TABLESTYLE").Target;
                return tableStyle = dict.Contains("Standard") ? dict.GetAt("Standard") : dict.SetAt("Standard", new TableStyle { Name = "Standard" });
            }
            set => tableStyle = value;
        }
    }
}
