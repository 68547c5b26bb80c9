// Stand-in for AdWindows.dll (namespace Autodesk.Windows), the host program's ribbon and main-window services,
// written from the calls this program makes; not the maker's code. A plain host: its ribbon is a list of tabs that
// the program reads and reorders, and its main window is this process's main window (its first open form; a hidden one when it has no form).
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
        /// as Mono does) its first open form that is not disposed; when the process shows none, a hidden main window of its own, as the host
        /// always has one (windows shown owned by it need a window behind the handle).</summary>
        public static IntPtr ApplicationWindow
        {
            get
            {
                var h = Process.GetCurrentProcess().MainWindowHandle;
                if (h != IntPtr.Zero) return h;
                foreach (System.Windows.Forms.Form form in System.Windows.Forms.Application.OpenForms)
                    if (!form.IsDisposed) return form.Handle;
                if (hiddenWindow == null || hiddenWindow.IsDisposed) hiddenWindow = new HostWindow();
                return hiddenWindow.Handle;
            }
        }

        private static HostWindow hiddenWindow;

        /// <summary>The host's main window where the process shows none: never shown.</summary>
        private sealed class HostWindow : System.Windows.Forms.Form
        {
            public HostWindow() { ShowInTaskbar = false; }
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
