// Stand-in for the Revit API UI (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 038 UIClassIxrevik (the add-in's start) calls on the application it is handed: binding a handler to one of the
// host's commands, the dockable panes (none registered here), and opening a model file as the active document.
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI
{
    public partial class UIControlledApplication
    {
        /// <summary>Binds the add-in's handlers to the host's command (as the session does).</summary>
        public AddInCommandBinding CreateAddInCommandBinding(RevitCommandId commandId) => _uiApp.CreateAddInCommandBinding(commandId);

        /// <summary>The pane registered under the id (the session's: none here, so null).</summary>
        public DockablePane GetDockablePane(DockablePaneId id) => _uiApp.GetDockablePane(id);
    }

    public partial class UIApplication
    {
        /// <summary>Opens the model file and makes it the active document. The options are kept without effect;
        /// detachAndPrompt has no meaning for the stand-in's files.</summary>
        public UIDocument OpenAndActivateDocument(ModelPath modelPath, OpenOptions openOptions, bool detachAndPrompt)
        {
            Application.OpenDocumentFile(ModelPathUtils.ConvertModelPathToUserVisiblePath(modelPath));
            return ActiveUIDocument;
        }
    }
}
