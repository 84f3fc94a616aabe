// Host stand-in: Autodesk.AutoCAD.Windows.SaveFileDialog, part of the CAD host: its save-file dialog, shown as a plain
// WinForms save-file dialog for the given extension.
using System;

namespace Autodesk.AutoCAD.Windows
{
    public partial class SaveFileDialog
    {
        [Flags]
        public enum SaveFileDialogFlags { None = 0, AllowAnyExtension = 1 }

        private readonly string title, defaultName, extension;
        public SaveFileDialog(string title, string defaultName, string extension, string dialogName, SaveFileDialogFlags flags)
        {
            this.title = title; this.defaultName = defaultName; this.extension = extension;
        }
        public string Filename { get; private set; } = "";
        public System.Windows.Forms.DialogResult ShowDialog()
        {
            using (var d = new System.Windows.Forms.SaveFileDialog { Title = title, FileName = defaultName, DefaultExt = extension, Filter = extension + " files|*." + extension + "|All files|*.*" })
            {
                var r = d.ShowDialog();
                if (r == System.Windows.Forms.DialogResult.OK) Filename = d.FileName;
                return r;
            }
        }
    }
}
