using System;

namespace Microsoft.Office.Interop.Excel
{
    public partial class Application
    {
        public object AutomationSecurity { get; set; }
        public void Quit() { throw new NotImplementedException(); }
        public bool Visible { get; set; }
        public object Workbooks { get; set; }
    }
    public partial class ApplicationClass
    {
    }
    public partial interface Range
    {
        void BorderAround(object xlContinuous, object xlThin);
        object Borders(object xlInsideHorizontal);
        object Cells(int arg0, int arg1);
        double ColumnWidth { get; set; }
        void Copy(Microsoft.Office.Interop.Excel.Range objrange);
        object HorizontalAlignment { get; set; }
        void Insert(object shift);
        void Merge();
        string Value { get; set; }
        object VerticalAlignment { get; set; }
            object HasFormula { get; set; }
        string NumberFormat { get; set; }
    }
    public partial interface Sheets
    {
        object Count { get; set; }
        Microsoft.Office.Interop.Excel.Worksheet Item(object i);
    }
    public partial interface Workbook
    {
        Microsoft.Office.Interop.Excel.Worksheet ActiveSheet { get; set; }
        void Close();
        void Save();
        void SaveAs(string fileToCreate);
        Microsoft.Office.Interop.Excel.Sheets Sheets { get; set; }
    }
    public partial interface Worksheet
    {
        void Activate();
        Microsoft.Office.Interop.Excel.Range Cells(int currentRow, int checkColumnNumber);
        Microsoft.Office.Interop.Excel.Range Range(object currentcell, object arg1 = default);
        Microsoft.Office.Interop.Excel.Range Rows(int currentRow);
            object name { get; set; }
        object Visible { get; set; }
    }
    public enum XlBordersIndex
    {
            xlEdgeBottom,
        xlInsideHorizontal,
        xlInsideVertical,
    }
    public enum XlBorderWeight
    {
            xlMedium,
        xlThick,
        xlThin,
    }
    public enum XlHAlign
    {
            xlHAlignCenter,
        xlHAlignLeft,
        xlHAlignRight,
    }
    public enum XlInsertShiftDirection
    {
            xlShiftDown,
    }
    public enum XlLineStyle
    {
            xlContinuous,
    }
    public enum XlSheetVisibility
    {
            xlSheetVeryHidden,
    }
    public enum XlVAlign
    {
            xlVAlignBottom,
        xlVAlignCenter,
        xlVAlignTop,
    }
}
