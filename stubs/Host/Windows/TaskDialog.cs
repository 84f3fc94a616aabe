// Host stand-in: Autodesk.Windows.TaskDialog, the host UI library's message dialog. Show puts the texts in a plain
// message box; its links cannot be clicked there, so the callback is kept but never called.
using System;
using System.Windows.Forms;

namespace Autodesk.Windows
{
    public partial class TaskDialog
    {
        public string WindowTitle { get; set; }
        public string MainInstruction { get; set; }
        public string ContentText { get; set; }
        public bool EnableHyperlinks { get; set; }
        public bool EnableVerificationHandler { get; set; }
        public TaskDialogIcon MainIcon { get; set; }
        public bool UseCommandLinks { get; set; }
        public bool AllowDialogCancellation { get; set; }
        public TaskDialogCallback Callback { get; set; }
        public void Show() => MessageBox.Show(MainInstruction + Environment.NewLine + Environment.NewLine + ContentText, WindowTitle,
            MessageBoxButtons.OK, MessageBoxIcon.Warning);
    }
}
