// Stand-in for AdWindows.dll (namespace Autodesk.Windows), the host program's ribbon and main-window services,
// written from the calls this program makes; not the maker's code. A plain host: its ribbon is a list of tabs that
// the program reads and reorders, and its main window is this process's main window (its first open form; none when it has no form).
using System;
using System.Collections.ObjectModel;
using System.Diagnostics;

namespace Autodesk.Windows
{
    public static partial class ComponentManager
    {
        /// <summary>The host's ribbon.</summary>
        public static RibbonControl Ribbon { get; } = new RibbonControl();

        /// <summary>The handle of the host's main window: the process's main window, or (where the system names none,
        /// as Mono does) its first open form; IntPtr.Zero when the process shows none.</summary>
        public static IntPtr ApplicationWindow
        {
            get
            {
                var h = Process.GetCurrentProcess().MainWindowHandle;
                if (h != IntPtr.Zero) return h;
                var forms = System.Windows.Forms.Application.OpenForms;
                return forms.Count > 0 ? forms[0].Handle : IntPtr.Zero;
            }
        }

        /// <summary>Raised by the host before it runs a ribbon command (RaisePreviewExecute).</summary>
#pragma warning disable CS0067
        public static event EventHandler PreviewExecute;
#pragma warning restore CS0067
    }

    public partial class RibbonControl
    {
        /// <summary>The tabs in the order the ribbon shows them.</summary>
        public ObservableCollection<RibbonTab> Tabs { get; } = new ObservableCollection<RibbonTab>();
    }

    public partial class RibbonTab
    {
        public string Name { get; set; }
        public bool IsVisible { get; set; } = true;
        public bool IsActive { get; set; }
    }
}
