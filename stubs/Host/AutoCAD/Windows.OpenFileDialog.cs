// Host stand-in: Autodesk.AutoCAD.Windows.OpenFileDialog, part of the CAD host: its file dialog, shown as a plain
// WinForms open-file dialog for the given extension.
using System;

namespace Autodesk.AutoCAD.Windows
{
    public partial class OpenFileDialog
    {
        [Flags]
        public enum OpenFileDialogFlags { None = 0 }

        private readonly string title, defaultName, extension;
        public OpenFileDialog(string title, string defaultName, string extension, string dialogName, OpenFileDialogFlags flags)
        {
            this.title = title; this.defaultName = defaultName; this.extension = extension;
        }
        public string Filename { get; private set; } = "";
        public System.Windows.Forms.DialogResult ShowDialog()
        {
            using (var d = new System.Windows.Forms.OpenFileDialog { Title = title, FileName = defaultName, Filter = extension + " files|*." + extension + "|All files|*.*" })
            {
                var r = d.ShowDialog();
                if (r == System.Windows.Forms.DialogResult.OK) Filename = d.FileName;
                return r;
            }
        }
    }
}
