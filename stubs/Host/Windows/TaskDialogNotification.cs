// Host stand-in: Autodesk.Windows.TaskDialogNotification, the kinds of task dialog notification.
namespace Autodesk.Windows
{
    public enum TaskDialogNotification
    {
        HyperlinkClicked,
    }
}
