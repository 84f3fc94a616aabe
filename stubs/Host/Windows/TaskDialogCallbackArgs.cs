// Host stand-in: Autodesk.Windows.TaskDialogCallbackArgs, what a task dialog notification carries.
namespace Autodesk.Windows
{
    public partial class TaskDialogCallbackArgs
    {
        public TaskDialogNotification Notification { get; set; }
        public string Hyperlink { get; set; }
    }
}
