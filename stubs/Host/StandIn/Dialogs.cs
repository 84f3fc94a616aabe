// Host stand-in: the host's dialog activation. A dialog the host shows becomes the active window, so its Activated
// event fires; under Xvfb without a window manager no window is ever activated, so the stand-in raises it once when
// the dialog is shown.
using System;
using System.Reflection;
using System.Windows.Forms;

namespace StandIn
{
    internal static class Dialogs
    {
        internal static Form Activating(Form form)
        {
            void shown(object s, EventArgs e)
            {
                form.Shown -= shown;
                typeof(Form).GetMethod("OnActivated", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, new object[] { EventArgs.Empty });
            }
            form.Shown += shown;
            return form;
        }

        /// <summary>
        /// Shows a dialog modally. Under Mono a dialog whose Load throws is disposed inside ShowDialog, which then
        /// throws and leaves a quit message queued: it is taken off here, or the next dialog would close at once.
        /// </summary>
        internal static DialogResult Modal(Form form, Func<DialogResult> show)
        {
            Activating(form);
            try { return show(); }
            catch (ObjectDisposedException) when (form.IsDisposed) { System.Windows.Forms.Application.DoEvents(); throw; }
        }
    }
}
