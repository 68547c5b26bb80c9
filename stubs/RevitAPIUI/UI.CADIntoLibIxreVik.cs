// Stand-in for the Revit UI API (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 069 CADIntoLibIxreVik calls: a task dialog made with a title, its text and command links. It shows its text in
// a message box, which has no links to choose, so no link is chosen.
namespace Autodesk.Revit.UI
{
    public enum TaskDialogCommandLinkId { CommandLink1 = 1001, CommandLink2 = 1002, CommandLink3 = 1003, CommandLink4 = 1004 }

    public partial class TaskDialog
    {
        private readonly string _title;
        private readonly System.Collections.Generic.Dictionary<TaskDialogCommandLinkId, string> _links = new System.Collections.Generic.Dictionary<TaskDialogCommandLinkId, string>();
        public TaskDialog(string title) { _title = title; }
        public string MainInstruction { get; set; } = "";
        public string MainContent { get; set; } = "";
        public void AddCommandLink(TaskDialogCommandLinkId id, string mainContent) => _links[id] = mainContent;
        public TaskDialogResult Show()
        {
            System.Windows.Forms.MessageBox.Show((MainInstruction + "\n" + MainContent).Trim(), _title);
            return TaskDialogResult.Close;
        }
    }
}
