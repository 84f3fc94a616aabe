// Host stand-in: Autodesk.Windows.TaskDialogCallback, the host UI library's task dialog notification handler.
namespace Autodesk.Windows
{
    public delegate bool TaskDialogCallback(object dialog, TaskDialogCallbackArgs e, object sender);
}
