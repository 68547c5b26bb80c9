// Stand-in for the Revit API UI (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 061 ElteNex calls: the host's idle event (its property windows follow the selection from it), the provider
// interface of a dockable pane, and the WPF control that previews a view of a document.
using System;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI.Events
{
    /// <summary>What the host hands to an Idling handler.</summary>
    public partial class IdlingEventArgs : EventArgs
    {
        public IdlingEventArgs() { }
    }
}

namespace Autodesk.Revit.UI
{
    /// <summary>A window that the host can show as a dockable pane.</summary>
    public interface IDockablePaneProvider
    {
        void SetupDockablePane(DockablePaneProviderData data);
    }

    public partial class UIApplication
    {
        /// <summary>Raised when the host is idle; <see cref="RaiseIdling"/> raises it (the host's loop or a test).</summary>
        public event EventHandler<Events.IdlingEventArgs> Idling;
        public void RaiseIdling() => Idling?.Invoke(this, new Events.IdlingEventArgs());
    }

    public partial class UIControlledApplication
    {
        /// <summary>The session's idle event.</summary>
        public event EventHandler<Events.IdlingEventArgs> Idling
        {
            add { _uiApp.Idling += value; }
            remove { _uiApp.Idling -= value; }
        }
    }

    public partial class ExternalEvent
    {
        /// <summary>As Create; the host also records the handler's runs in its journal.</summary>
        public static ExternalEvent CreateJournalable(IExternalEventHandler handler) => Create(handler);
    }

    public enum DockPosition { Floating = 0, Left = 1, Right = 2, Top = 3, Bottom = 4, Tabbed = 5 }

    public partial class DockablePaneState
    {
        public DockPosition DockPosition { get; set; } = DockPosition.Floating;
    }

    public partial class DockablePaneProviderData
    {
        /// <summary>The WPF element that the pane shows.</summary>
        public System.Windows.FrameworkElement FrameworkElement { get; set; }
    }

    public partial class DockablePane
    {
        public bool IsShown() => Shown;
    }

    /// <summary>A WPF control that shows one view of a document (compile only: Mono has no WPF).</summary>
    public partial class PreviewControl : System.Windows.Controls.Control, IDisposable
    {
        public PreviewControl(Document document, ElementId viewId) { Document = document; ViewId = viewId; }
        public Document Document { get; }
        public ElementId ViewId { get; }
        public void Dispose() { }
    }
}
