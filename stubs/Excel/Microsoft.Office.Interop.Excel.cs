// Stand-in for the spreadsheet program's automation interface (Microsoft.Office.Interop.Excel), made by the
// plug-in's own New Excel.Application / New Excel.ApplicationClass / CreateObject("Excel.Application") calls.
// Workbooks are real .xlsx files read and written through ClosedXML; only the members the plug-in calls are here.
// Rows, columns and sheet positions count from 1, as in the spreadsheet program.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using ClosedXML.Excel;

namespace Microsoft.Office.Core
{
    public enum MsoAutomationSecurity { msoAutomationSecurityForceDisable }
}

namespace Microsoft.Office.Interop.Excel
{
    [ProgId("Excel.Application")]
    public partial class Application
    {
        public Application() { Workbooks = new Workbooks(this); }
        public object AutomationSecurity { get; set; }
        public bool Visible { get; set; }
        public bool DisplayAlerts { get; set; } = true;
        public Workbooks Workbooks { get; }
        /// <summary>Ends the session: workbooks still open are dropped unsaved.</summary>
        public void Quit() => Workbooks.Clear();
    }

    public partial class ApplicationClass : Application { }

    public partial class Workbooks : IEnumerable
    {
        private readonly List<Workbook> books = new List<Workbook>();
        internal Workbooks(Application app) { Application = app; }
        public Application Application { get; }
        public int Count => books.Count;
        public Workbook this[int i] => books[i - 1];
        /// <summary>A new workbook with one sheet, "Sheet1".</summary>
        public Workbook Add()
        {
            var wb = new XLWorkbook();
            wb.AddWorksheet("Sheet1");
            var b = new Workbook(this, wb, null);
            books.Add(b);
            return b;
        }
        /// <summary>Opens an .xlsx file; the other arguments of the spreadsheet program's Open are accepted and ignored.</summary>
        public Workbook Open(string fileName, object updateLinks = null, object readOnly = null, object format = null, object password = null,
            object writeResPassword = null, object ignoreReadOnlyRecommended = null, object origin = null, object delimiter = null,
            object editable = null, object notify = null, object converter = null, object addToMru = null, object local = null, object corruptLoad = null)
        {
            var path = Path.GetFullPath(fileName.Replace('\\', Path.DirectorySeparatorChar));
            if (!File.Exists(path)) throw new COMException("cannot find " + fileName);
            var b = new Workbook(this, new XLWorkbook(path), path);
            books.Add(b);
            return b;
        }
        internal void Remove(Workbook b) => books.Remove(b);
        internal void Clear() => books.Clear();
        public IEnumerator GetEnumerator() => books.GetEnumerator();
    }

    public partial class Workbook
    {
        private readonly Workbooks owner;
        internal readonly XLWorkbook Book;
        private Worksheet active;
        internal Workbook(Workbooks w, XLWorkbook book, string path) { owner = w; Book = book; FullName = path; }
        /// <summary>The file the workbook was opened from or saved to, or Nothing for a new one.</summary>
        public string FullName { get; private set; }
        /// <summary>
        /// Every new workbook is named Book1 in this stub, whereas Excel numbers them Book1, Book2
        /// and so on.
        /// </summary>
        public string Name => FullName == null ? "Book1" : Path.GetFileName(FullName);
        public Sheets Sheets => new Sheets(this);
        public Sheets Worksheets => Sheets;
        public Worksheet ActiveSheet
        {
            get => active ?? (active = new Worksheet(this, Book.Worksheets.First()));
            set => active = value;
        }
        internal void Activate(Worksheet s) => active = s;
        public void Save()
        {
            if (FullName == null) throw new COMException("the workbook has no file yet: use SaveAs");
            Book.SaveAs(FullName);
        }
        public void SaveAs(string fileName)
        {
            FullName = Path.GetFullPath(fileName.Replace('\\', Path.DirectorySeparatorChar));
            Book.SaveAs(FullName);
        }
        public void Close(object saveChanges = null)
        {
            // When saveChanges is omitted, changes are dropped silently here, while Excel asks the
            // user whether to save a changed workbook.
            if (saveChanges is bool b && b) Save();
            owner.Remove(this);
        }
    }

    public partial class Sheets : IEnumerable
    {
        private readonly Workbook book;
        internal Sheets(Workbook b) { book = b; }
        public int Count => book.Book.Worksheets.Count;
        /// <summary>A sheet by position (from 1) or by tab name; a missing one is an error.</summary>
        public Worksheet Item(object index)
        {
            if (index is string name)
                return book.Book.Worksheets.TryGetWorksheet(name, out var ws) ? new Worksheet(book, ws) : throw new COMException("there is no sheet " + name);
            int i = Convert.ToInt32(index);
            if (i < 1 || i > Count) throw new COMException("there is no sheet " + i);
            return new Worksheet(book, book.Book.Worksheet(i));
        }
        /// <summary>
        /// The new sheet is added at the end and not activated here, whereas Excel's Add puts it
        /// before the active sheet and makes it active.
        /// </summary>
        public Worksheet Add() => new Worksheet(book, book.Book.AddWorksheet());
        public IEnumerator GetEnumerator() => book.Book.Worksheets.Select(w => new Worksheet(book, w)).ToList().GetEnumerator();
    }

    public partial class Worksheet
    {
        private readonly Workbook book;
        internal readonly IXLWorksheet Sheet;
        internal Worksheet(Workbook b, IXLWorksheet s) { book = b; Sheet = s; }
        public string Name { get => Sheet.Name; set => Sheet.Name = value; }
        public XlSheetVisibility Visible
        {
            get => Sheet.Visibility == XLWorksheetVisibility.Visible ? XlSheetVisibility.xlSheetVisible : Sheet.Visibility == XLWorksheetVisibility.Hidden ? XlSheetVisibility.xlSheetHidden : XlSheetVisibility.xlSheetVeryHidden;
            set => Sheet.Visibility = value == XlSheetVisibility.xlSheetVisible ? XLWorksheetVisibility.Visible : value == XlSheetVisibility.xlSheetHidden ? XLWorksheetVisibility.Hidden : XLWorksheetVisibility.VeryHidden;
        }
        public void Activate() => book.Activate(this);
        public Range Cells(int row, int column) => new Range(this, Sheet.Range(row, column, row, column));
        /// <summary>A range by address ("B3", "A1:C4") or between two cells.</summary>
        public Range Range(object cell1, object cell2 = null)
        {
            IXLRange a = cell1 is Range r1 ? r1.R : Sheet.Range(Convert.ToString(cell1));
            if (cell2 == null) return new Range(this, a);
            IXLRange b = cell2 is Range r2 ? r2.R : Sheet.Range(Convert.ToString(cell2));
            return new Range(this, Sheet.Range(a.FirstCell().Address, b.LastCell().Address));
        }
        /// <summary>A whole row.</summary>
        public Range Rows(int row) => new Range(this, Sheet.Range(row, 1, row, XLHelper.MaxColumnNumber)) { WholeRow = true };
    }

    public partial class Range
    {
        private readonly Worksheet sheet;
        internal readonly IXLRange R;
        internal bool WholeRow;
        internal Range(Worksheet s, IXLRange r) { sheet = s; R = r; }
        private IXLCell First => R.FirstCell();
        public int Row => First.Address.RowNumber;
        public int Column => First.Address.ColumnNumber;
        public Range Cells(int row, int column) => new Range(sheet, sheet.Sheet.Range(Row + row - 1, Column + column - 1, Row + row - 1, Column + column - 1));
        /// <summary>The first cell's value: Nothing when empty, a Double for numbers, a Boolean, else its text. Setting it sets every cell.</summary>
        public object Value
        {
            get
            {
                // Only the first cell is read, even for a multi-cell range, while Excel returns a
                // two-dimensional array of all the values.
                var v = First.Value;
                if (v.IsBlank) return null;
                if (v.IsNumber) return v.GetNumber();
                if (v.IsBoolean) return v.GetBoolean();
                if (v.IsDateTime) return v.GetDateTime();
                return v.ToString();
            }
            set
            {
                foreach (var c in R.Cells())
                {
                    if (value == null) c.Clear(XLClearOptions.Contents);
                    else if (value is string s) { if (s.StartsWith("=")) c.FormulaA1 = s.Substring(1); else c.Value = s; }
                    else if (value is bool b) c.Value = b;
                    else if (value is DateTime d) c.Value = d;
                    else if (value is IConvertible && double.TryParse(Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, out var n)) c.Value = n;
                    else c.Value = Convert.ToString(value);
                }
            }
        }
        /// <summary>
        /// Value2 is just Value here, so dates come back as DateTime, while Excel's Value2 gives
        /// them as Double serial numbers.
        /// </summary>
        public object Value2 { get => Value; set => Value = value; }
        public string Text => First.GetFormattedString();
        public bool HasFormula => First.HasFormula;
        public string NumberFormat
        {
            get => First.Style.NumberFormat.Format ?? "General";
            set => R.Style.NumberFormat.Format = value;
        }
        public double ColumnWidth
        {
            get => sheet.Sheet.Column(Column).Width;
            set { for (int c = Column; c <= R.LastCell().Address.ColumnNumber; c++) sheet.Sheet.Column(c).Width = value; }
        }
        public object HorizontalAlignment
        {
            // This getter returns ClosedXML's alignment value, not an Excel constant, and the
            // setter maps any value other than centre or right to left.
            get => R.Style.Alignment.Horizontal;
            set => R.Style.Alignment.Horizontal = (XlHAlign)Convert.ToInt32(value) == XlHAlign.xlHAlignCenter ? XLAlignmentHorizontalValues.Center :
                (XlHAlign)Convert.ToInt32(value) == XlHAlign.xlHAlignRight ? XLAlignmentHorizontalValues.Right : XLAlignmentHorizontalValues.Left;
        }
        public object VerticalAlignment
        {
            get => R.Style.Alignment.Vertical;
            set => R.Style.Alignment.Vertical = (XlVAlign)Convert.ToInt32(value) == XlVAlign.xlVAlignCenter ? XLAlignmentVerticalValues.Center :
                (XlVAlign)Convert.ToInt32(value) == XlVAlign.xlVAlignTop ? XLAlignmentVerticalValues.Top : XLAlignmentVerticalValues.Bottom;
        }
        public void Merge() => R.Merge();
        /// <summary>Inserts empty rows above this row range (the rows below move down).</summary>
        public void Insert(object shift = null)
        {
            if (WholeRow) sheet.Sheet.Row(Row).InsertRowsAbove(R.RowCount());
            else R.InsertRowsAbove(R.RowCount());
        }
        /// <summary>Copies values, formulas and formats to a destination range (its first cell).</summary>
        public void Copy(Range destination)
        {
            if (WholeRow) sheet.Sheet.Row(Row).CopyTo(destination.sheet.Sheet.Row(destination.Row));
            else R.CopyTo(destination.First);
        }
        public void BorderAround(object lineStyle = null, object weight = null) => R.Style.Border.OutsideBorder = Style(weight);
        public Border Borders(XlBordersIndex index) => new Border(R, index);
        internal static XLBorderStyleValues Style(object weight) =>
            weight == null ? XLBorderStyleValues.Thin : (XlBorderWeight)Convert.ToInt32(weight) == XlBorderWeight.xlThick ? XLBorderStyleValues.Thick :
            (XlBorderWeight)Convert.ToInt32(weight) == XlBorderWeight.xlMedium ? XLBorderStyleValues.Medium : XLBorderStyleValues.Thin;
    }

    /// <summary>One border of a range: setting LineStyle draws it (thin), Weight sets its thickness.</summary>
    public partial class Border
    {
        private readonly IXLRange r; private readonly XlBordersIndex index;
        internal Border(IXLRange range, XlBordersIndex i) { r = range; index = i; }
        private void Set(XLBorderStyleValues s)
        {
            var b = r.Style.Border;
            switch (index)
            {
                case XlBordersIndex.xlEdgeBottom: b.BottomBorder = s; break;
                case XlBordersIndex.xlInsideHorizontal: if (r.RowCount() > 1) foreach (var row in r.Rows().Skip(1)) row.Style.Border.TopBorder = s; break;
                case XlBordersIndex.xlInsideVertical: if (r.ColumnCount() > 1) foreach (var col in r.Columns().Skip(1)) col.Style.Border.LeftBorder = s; break;
            }
        }
        /// <summary>
        /// Reading LineStyle or Weight always gives null here, and setting any LineStyle, including
        /// none, draws a thin line, whereas Excel reports the border and can remove it.
        /// </summary>
        public object LineStyle { get => null; set => Set(XLBorderStyleValues.Thin); }
        public object Weight { get => null; set => Set(Range.Style(value)); }
    }

    /// <summary>
    /// These enums count from 0, unlike Excel's own constants, so a raw Excel number passed as an
    /// object matches none of the cases and either takes the fallback branch or is ignored.
    /// </summary>
    public enum XlBordersIndex { xlEdgeBottom, xlInsideVertical, xlInsideHorizontal }
    public enum XlBorderWeight { xlThin, xlMedium, xlThick }
    public enum XlHAlign { xlHAlignLeft, xlHAlignCenter, xlHAlignRight }
    public enum XlVAlign { xlVAlignBottom, xlVAlignCenter, xlVAlignTop }
    public enum XlInsertShiftDirection { xlShiftDown }
    public enum XlLineStyle { xlContinuous }
    public enum XlSheetVisibility { xlSheetVisible, xlSheetHidden, xlSheetVeryHidden }
}
