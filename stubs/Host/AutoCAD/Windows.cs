// Host stand-in: the host's windows and its own file, colour and line type dialogs.
using System;

namespace Autodesk.AutoCAD.Windows
{
    /// <summary>The host's main window: here no real window, so dialogs have no owner.</summary>
    public partial class Window : System.Windows.Forms.IWin32Window
    {
        public IntPtr Handle => IntPtr.Zero;
    }

    public partial class ColorDialog
    {
            public Autodesk.AutoCAD.Colors.Color Color { get; set; }
        public bool IncludeByBlockByLayer { get; set; }
        public System.Windows.Forms.DialogResult ShowDialog() { throw new NotImplementedException(); }
    }

    public partial class LinetypeDialog
    {
            public object Linetype { get; set; }
        public System.Windows.Forms.DialogResult ShowDialog { get; set; }
    }

    public partial class SaveFileDialog
    {
            public SaveFileDialog(string arg0, string arg1, string arg2, string arg3, object arg4) { throw new NotImplementedException(); }
        public string Filename { get; set; }
        public static object SaveFileDialogFlags { get; set; }
        public System.Windows.Forms.DialogResult ShowDialog() { throw new NotImplementedException(); }
    }
}

namespace Autodesk.AutoCAD.Windows.Data
{
    public partial class HatchPatterns
    {
            public static object Instance { get; set; }
    }
}
