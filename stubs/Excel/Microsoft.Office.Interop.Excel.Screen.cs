// Stand-in for the spreadsheet program's window: a workbook left open in a visible session is what the user sees there.
// When the process ends, each such workbook is written as a copy into the folder STANDIN_EXCEL_SCREEN names (when set),
// so a run can read what the window showed; the workbook's own file stays as the plug-in left it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Microsoft.Office.Interop.Excel
{
    public partial class Application
    {
        private static readonly List<Application> sessions = new List<Application>();

        static Application() => AppDomain.CurrentDomain.ProcessExit += (s, e) => ShowOnScreen();

        private static void ShowOnScreen()
        {
            var dir = Environment.GetEnvironmentVariable("STANDIN_EXCEL_SCREEN");
            if (string.IsNullOrEmpty(dir)) return;
            Directory.CreateDirectory(dir);
            int n = 0;
            foreach (var book in sessions.Where(a => a.Visible).SelectMany(a => a.Workbooks.Cast<Workbook>()))
                using (var f = File.Create(Path.Combine(dir, "screen" + ++n + "-" + Path.GetFileNameWithoutExtension(book.Name) + ".xlsx")))
                    book.Book.SaveAs(f);
        }
    }
}
