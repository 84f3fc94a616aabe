// Host stand-in: the host's windows and its own file, colour and line type dialogs.
using System;
using System.Linq;

namespace Autodesk.AutoCAD.Windows
{
    /// <summary>The host's main window: here no real window, so dialogs have no owner.</summary>
    public partial class Window : System.Windows.Forms.IWin32Window
    {
        public IntPtr Handle => IntPtr.Zero;
    }

    /// <summary>The host's colour dialog: a window with the colour as text (an index 1-255, ByLayer, ByBlock or
    /// "rgb r,g,b") in txtColor and the buttons OK and Cancel.</summary>
    public partial class ColorDialog
    {
        public Autodesk.AutoCAD.Colors.Color Color { get; set; }
        public bool IncludeByBlockByLayer { get; set; }
        public System.Windows.Forms.DialogResult ShowDialog()
        {
            var text = Color == null ? "" : Color.IsByLayer ? "ByLayer" : Color.IsByBlock ? "ByBlock" : Color.ColorMethod == Autodesk.AutoCAD.Colors.ColorMethod.ByColor ? $"rgb {Color.Red},{Color.Green},{Color.Blue}" : Color.ColorIndex.ToString();
            var box = new System.Windows.Forms.TextBox { Name = "txtColor", Text = text, Left = 10, Top = 10, Width = 200 };
            return HostDialog.Show("Select Color", box, () => Color = (Autodesk.AutoCAD.Colors.Color)Autodesk.AutoCAD.DatabaseServices.DrawingFile.FromText(box.Text, typeof(Autodesk.AutoCAD.Colors.Color), null));
        }
    }

    /// <summary>The host's line type dialog: the line types of the working drawing in cboLinetype, OK and Cancel.</summary>
    public partial class LinetypeDialog
    {
        public Autodesk.AutoCAD.DatabaseServices.ObjectId Linetype { get; set; }
        public System.Windows.Forms.DialogResult ShowDialog()
        {
            var db = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase;
            var records = db.Live<Autodesk.AutoCAD.DatabaseServices.LinetypeTableRecord>().ToList();
            var box = new System.Windows.Forms.ComboBox { Name = "cboLinetype", DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, Left = 10, Top = 10, Width = 200 };
            box.Items.AddRange(records.Select(l => (object)l.Name).ToArray());
            box.SelectedIndex = records.FindIndex(l => l.ObjectId == Linetype);
            return HostDialog.Show("Select Linetype", box, () => Linetype = box.SelectedIndex < 0 ? Autodesk.AutoCAD.DatabaseServices.ObjectId.Null : records[box.SelectedIndex].ObjectId);
        }
    }

    /// <summary>Stand-in only: a modal window with one input and the buttons OK and Cancel; OK takes the input.</summary>
    internal static class HostDialog
    {
        internal static System.Windows.Forms.DialogResult Show(string title, System.Windows.Forms.Control input, Action take)
        {
            using (var f = new System.Windows.Forms.Form { Name = "HostDialog", Text = title, Width = 240, Height = 110, FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog })
            {
                var ok = new System.Windows.Forms.Button { Name = "OK", Text = "OK", Left = 10, Top = 40, DialogResult = System.Windows.Forms.DialogResult.OK };
                var cancel = new System.Windows.Forms.Button { Name = "Cancel", Text = "Cancel", Left = 100, Top = 40, DialogResult = System.Windows.Forms.DialogResult.Cancel };
                f.Controls.AddRange(new System.Windows.Forms.Control[] { input, ok, cancel });
                f.AcceptButton = ok; f.CancelButton = cancel;
                var r = f.ShowDialog();
                if (r == System.Windows.Forms.DialogResult.OK) take();
                return r;
            }
        }
    }

}

namespace Autodesk.AutoCAD.Windows.Data
{
    /// <summary>The hatch patterns the host knows: SOLID and those named ("*NAME,") in the acad.pat support file, if found.</summary>
    public partial class HatchPatterns
    {
        public static HatchPatterns Instance { get; } = new HatchPatterns();
        public IObservable<string> AllPatterns
        {
            get
            {
                var names = new System.Collections.Generic.List<string> { "SOLID" };
                string file = null;
                try { file = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("acad.pat", null, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default); } catch (Autodesk.AutoCAD.Runtime.Exception) { }
                if (file != null) names.AddRange(System.IO.File.ReadAllLines(file).Where(l => l.StartsWith("*")).Select(l => l.Substring(1).Split(',')[0].Trim()));
                return new Patterns(names);
            }
        }

        private sealed class Patterns : IObservable<string>, IDisposable
        {
            private readonly System.Collections.Generic.List<string> names;
            internal Patterns(System.Collections.Generic.List<string> list) { names = list; }
            public IDisposable Subscribe(IObserver<string> observer)
            {
                foreach (var n in names) observer.OnNext(n);
                observer.OnCompleted();
                return this;
            }
            public void Dispose() { }
        }
    }
}
