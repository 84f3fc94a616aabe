// Host stand-in: Autodesk.Windows.TaskDialogIcon, the task dialog's main icon.
namespace Autodesk.Windows
{
    public enum TaskDialogIcon
    {
        Warning,
    }
}
