// Stand-in for AdWindows.dll (namespace Autodesk.Windows), written from the calls this program makes; not the maker's
// code. What 038 UIClassIxrevik (the add-in's start) uses: a tab of the ribbon can be disabled (the add-in locks the
// tabs of unlicensed disciplines), and the host raises PreviewExecute before it runs a ribbon command.
using System;

namespace Autodesk.Windows
{
    public static partial class ComponentManager
    {
        /// <summary>For the host program: raises PreviewExecute before it runs the ribbon command of the item.</summary>
        public static void RaisePreviewExecute(object item) => PreviewExecute?.Invoke(item, EventArgs.Empty);
    }

    public partial class RibbonTab
    {
        /// <summary>Whether the tab's panels can be used.</summary>
        public bool IsEnabled { get; set; } = true;
    }
}
