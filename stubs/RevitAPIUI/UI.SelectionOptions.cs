// Stand-in for the Revit API UI (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 015 GarsaFen's view-style command (SetTheView) sets: the session's selection options (whether pinned
// elements can be picked).
namespace Autodesk.Revit.UI.Selection
{
    public partial class SelectionUIOptions
    {
        private static SelectionUIOptions _session;
        private SelectionUIOptions() { }
        /// <summary>The options of the session (one object).</summary>
        public static SelectionUIOptions GetSelectionUIOptions() => _session ?? (_session = new SelectionUIOptions());
        public bool SelectPinned { get; set; } = true;
    }
}
