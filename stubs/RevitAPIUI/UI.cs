// Stand-in for the Revit UI API (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// The host's user interface: the session (UIApplication), the open document's selection, external events (run at
// once when raised), and task dialogs (shown as message boxes).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI
{
    /// <summary>The host session's user interface. The host (or a test) makes one for its Application; the last one
    /// made is the session that external events run in.</summary>
    public partial class UIApplication
    {
        internal static UIApplication Session;
        private readonly Dictionary<Document, UIDocument> _uiDocs = new Dictionary<Document, UIDocument>();

        public UIApplication(Application application) { Application = application; Session = this; }
        public Application Application { get; }

        /// <summary>The document opened last that is still open; a family file that a command opens in the background
        /// (Application.OpenDocumentFile) does not take the place of the open project.</summary>
        public UIDocument ActiveUIDocument
        {
            get
            {
                var doc = Application.Documents.LastOrDefault(d => !d.IsFamilyDocument) ?? Application.Documents.LastOrDefault();
                if (doc == null) return null;
                if (!_uiDocs.TryGetValue(doc, out var ui)) _uiDocs[doc] = ui = new UIDocument(doc, this);
                return ui;
            }
        }

        /// <summary>The main window's screen rectangle: the host's screen, as far as the machine has one.</summary>
        public Rectangle MainWindowExtents
        {
            get
            {
                try { var b = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea; return new Rectangle(b.Left, b.Top, b.Right, b.Bottom); }
                catch (Exception) { return new Rectangle(0, 0, 0, 0); }
            }
        }
    }

    public partial class UIDocument
    {
        public UIDocument(Document document) : this(document, UIApplication.Session) { }
        internal UIDocument(Document document, UIApplication app) { Document = document; Application = app; Selection = new Selection.Selection(document); }
        public Document Document { get; }
        public UIApplication Application { get; }
        public Selection.Selection Selection { get; }
    }

    public partial class ExternalCommandData
    {
        public ExternalCommandData(UIApplication application) { Application = application; }
        public UIApplication Application { get; }
    }

    public partial class Rectangle
    {
        public Rectangle(int left, int top, int right, int bottom) { Left = left; Top = top; Right = right; Bottom = bottom; }
        public int Left { get; }
        public int Top { get; }
        public int Right { get; }
        public int Bottom { get; }
    }

    public partial interface IExternalEventHandler
    {
        void Execute(UIApplication app);
        string GetName();
    }

    public enum ExternalEventRequest { Accepted = 0, Pending = 1, Denied = 2, TimedOut = 3 }

    /// <summary>An event a modeless window raises to change the model. Here the host is idle whenever the program
    /// runs, so <see cref="Raise"/> runs the handler at once, in the current session; as in the host, a handler's
    /// failure does not reach the window that raised it: the host shows it in a message box.</summary>
    public partial class ExternalEvent
    {
        private readonly IExternalEventHandler _handler;
        private ExternalEvent(IExternalEventHandler handler) { _handler = handler; }
        public static ExternalEvent Create(IExternalEventHandler handler) =>
            new ExternalEvent(handler ?? throw new Autodesk.Revit.Exceptions.ArgumentNullException(nameof(handler)));

        public ExternalEventRequest Raise()
        {
            if (UIApplication.Session == null) return ExternalEventRequest.Denied;
            try { _handler.Execute(UIApplication.Session); }
            catch (Exception ex) { System.Windows.Forms.MessageBox.Show(ex.Message, _handler.GetName()); }
            return ExternalEventRequest.Accepted;
        }
    }

    public enum TaskDialogResult { None = 0, Ok = 1, Cancel = 2, Yes = 6, No = 7, Close = 8, CommandLink1 = 1001, CommandLink2 = 1002, CommandLink3 = 1003, CommandLink4 = 1004 }

    public partial class TaskDialog
    {
        /// <summary>Shows the message in a message box.</summary>
        public static TaskDialogResult Show(string title, string mainInstruction)
        {
            System.Windows.Forms.MessageBox.Show(mainInstruction, title);
            return TaskDialogResult.Close;
        }
    }

    /// <summary>What a dockable pane starts as.</summary>
    public partial class DockablePaneState
    {
        internal System.Drawing.Rectangle FloatingRectangle;
        public void SetFloatingRectangle(Rectangle rect) =>
            FloatingRectangle = System.Drawing.Rectangle.FromLTRB(rect.Left, rect.Top, rect.Right, rect.Bottom);
    }

    public partial class DockablePaneProviderData
    {
        public DockablePaneProviderData() { }
        public DockablePaneState InitialState { get; set; } = new DockablePaneState();
    }

    public partial class UIControlledApplication { }
}

namespace Autodesk.Revit.UI.Selection
{
    /// <summary>The document's selection; the host or a test sets it with <see cref="SetElementIds"/>.</summary>
    public partial class Selection
    {
        private readonly Document _doc;
        internal readonly List<ElementId> Ids = new List<ElementId>();
        internal Selection(Document doc) { _doc = doc; }

        /// <summary>A copy of the selected ids (changing it does not change the selection).</summary>
        public ICollection<ElementId> GetElementIds() => Ids.Where(i => _doc.GetElement(i) != null).ToList();
        public void SetElementIds(ICollection<ElementId> elementIds) { Ids.Clear(); Ids.AddRange(elementIds.Distinct()); }

        /// <summary>The live element set of releases before 2015.</summary>
        public SelElementSet Elements => new SelElementSet(this, _doc);
    }

    public partial class SelElementSet : IEnumerable
    {
        private readonly Selection _sel; private readonly Document _doc;
        internal SelElementSet(Selection sel, Document doc) { _sel = sel; _doc = doc; }
        public int Size => _sel.Ids.Count;
        public void Clear() => _sel.Ids.Clear();
        public void Add(Element element) { if (!_sel.Ids.Contains(element.Id)) _sel.Ids.Add(element.Id); }
        public bool Contains(Element element) => _sel.Ids.Contains(element.Id);
        public IEnumerator GetEnumerator() => _sel.Ids.Select(_doc.GetElement).Where(e => e != null).ToList().GetEnumerator();
    }
}
