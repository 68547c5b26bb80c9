// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// The application's events, what an add-in sees of the application while it starts (ControlledApplication), and new
// project documents. The stand-in raises the events where the host does: DocumentOpened when a model file is opened,
// DocumentCreated when a project is made, DocumentSaving/Saved and DocumentSavingAs/SavedAs around Save and SaveAs,
// DocumentChanged when a transaction that changed the model commits. FailuresProcessing is never raised: no
// transaction here posts failures. ApplicationInitialized is raised by the host program (RaiseApplicationInitialized).
// A handler that throws does not stop the call that raised the event: as in the host, its message is shown.
using System;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Events;

namespace Autodesk.Revit.DB
{
    /// <summary>The id of an add-in (its manifest's AddInId).</summary>
    public partial class AddInId
    {
        private readonly Guid _guid;
        public AddInId(Guid val) { _guid = val; }
        public Guid GetGUID() => _guid;
    }

    public enum UnitSystem { Imperial = 0, Metric = 1 }
}

namespace Autodesk.Revit.DB.Events
{
    public partial class DocumentOpenedEventArgs : EventArgs
    {
        internal DocumentOpenedEventArgs(Document document) { Document = document; }
        public Document Document { get; }
    }

    public partial class DocumentCreatedEventArgs : EventArgs
    {
        internal DocumentCreatedEventArgs(Document document) { Document = document; }
        public Document Document { get; }
    }

    public partial class DocumentSavingEventArgs : EventArgs
    {
        internal DocumentSavingEventArgs(Document document) { Document = document; }
        public Document Document { get; }
    }

    public partial class DocumentSavedEventArgs : EventArgs
    {
        internal DocumentSavedEventArgs(Document document) { Document = document; }
        public Document Document { get; }
    }

    /// <summary>Raised before Save As: the document still has its old path.</summary>
    public partial class DocumentSavingAsEventArgs : EventArgs
    {
        internal DocumentSavingAsEventArgs(Document document) { Document = document; }
        public Document Document { get; }
    }

    /// <summary>Raised after Save As: the document has its new path.</summary>
    public partial class DocumentSavedAsEventArgs : EventArgs
    {
        internal DocumentSavedAsEventArgs(Document document) { Document = document; }
        public Document Document { get; }
    }

    public partial class DocumentChangedEventArgs : EventArgs
    {
        private readonly Document _doc;
        internal DocumentChangedEventArgs(Document document) { _doc = document; }
        public Document GetDocument() => _doc;
    }

    public partial class FailuresProcessingEventArgs : EventArgs
    {
        private readonly FailuresAccessor _accessor;
        internal FailuresProcessingEventArgs(FailuresAccessor accessor) { _accessor = accessor; }
        public FailuresAccessor GetFailuresAccessor() => _accessor;
    }

    public partial class ApplicationInitializedEventArgs : EventArgs
    {
        internal ApplicationInitializedEventArgs() { }
    }
}

namespace Autodesk.Revit.ApplicationServices
{
    public partial class Application
    {
        public event EventHandler<DocumentOpenedEventArgs> DocumentOpened;
        public event EventHandler<DocumentCreatedEventArgs> DocumentCreated;
        public event EventHandler<DocumentSavingEventArgs> DocumentSaving;
        public event EventHandler<DocumentSavedEventArgs> DocumentSaved;
        public event EventHandler<DocumentSavingAsEventArgs> DocumentSavingAs;
        public event EventHandler<DocumentSavedAsEventArgs> DocumentSavedAs;
        public event EventHandler<DocumentChangedEventArgs> DocumentChanged;
#pragma warning disable CS0067
        public event EventHandler<FailuresProcessingEventArgs> FailuresProcessing;
#pragma warning restore CS0067
        /// <summary>Offered to add-ins through <see cref="ControlledApplication.ApplicationInitialized"/>.</summary>
        internal event EventHandler<ApplicationInitializedEventArgs> ApplicationInitialized;

        /// <summary>For the host program (not in the host's own API): raised once, after every add-in has started.</summary>
        public void RaiseApplicationInitialized() => Raise(ApplicationInitialized, new ApplicationInitializedEventArgs());

        /// <summary>A new project from a template (a model file): the template's elements, no path until saved.</summary>
        public Document NewProjectDocument(string templateFileName)
        {
            var doc = new Document(this, "");
            ModelFile.Read(doc, templateFileName);
            return Created(doc);
        }

        /// <summary>A new project with no template: only its project information.</summary>
        public Document NewProjectDocument(UnitSystem unitSystem) => Created(new Document(this, ""));

        private Document Created(Document doc)
        {
            if (doc.ProjectInformation == null) doc.Place(new ProjectInfo(), doc.NextId);
            Opened(doc);
            Raise(DocumentCreated, new DocumentCreatedEventArgs(doc));
            return doc;
        }

        internal void RaiseDocumentOpened(Document doc) => Raise(DocumentOpened, new DocumentOpenedEventArgs(doc));
        internal void RaiseDocumentSaving(Document doc) => Raise(DocumentSaving, new DocumentSavingEventArgs(doc));
        internal void RaiseDocumentSaved(Document doc) => Raise(DocumentSaved, new DocumentSavedEventArgs(doc));
        internal void RaiseDocumentSavingAs(Document doc) => Raise(DocumentSavingAs, new DocumentSavingAsEventArgs(doc));
        internal void RaiseDocumentSavedAs(Document doc) => Raise(DocumentSavedAs, new DocumentSavedAsEventArgs(doc));
        internal void RaiseDocumentChanged(Document doc) => Raise(DocumentChanged, new DocumentChangedEventArgs(doc));

        /// <summary>Calls each handler with the application as sender; a handler's failure is shown, not passed on.</summary>
        private void Raise<T>(EventHandler<T> handlers, T args)
        {
            if (handlers == null) return;
            foreach (EventHandler<T> handler in handlers.GetInvocationList())
            {
                try { handler(this, args); }
                catch (Exception ex) { System.Windows.Forms.MessageBox.Show(ex.Message, typeof(T).Name.Replace("EventArgs", "")); }
            }
        }
    }

    /// <summary>The application as an add-in sees it while it starts: its version and its events.</summary>
    public partial class ControlledApplication
    {
        private readonly Application _app;
        internal ControlledApplication(Application application) { _app = application; }

        public string VersionNumber => _app.VersionNumber;

        public event EventHandler<DocumentOpenedEventArgs> DocumentOpened { add => _app.DocumentOpened += value; remove => _app.DocumentOpened -= value; }
        public event EventHandler<DocumentCreatedEventArgs> DocumentCreated { add => _app.DocumentCreated += value; remove => _app.DocumentCreated -= value; }
        public event EventHandler<DocumentSavingEventArgs> DocumentSaving { add => _app.DocumentSaving += value; remove => _app.DocumentSaving -= value; }
        public event EventHandler<DocumentSavedEventArgs> DocumentSaved { add => _app.DocumentSaved += value; remove => _app.DocumentSaved -= value; }
        public event EventHandler<DocumentSavingAsEventArgs> DocumentSavingAs { add => _app.DocumentSavingAs += value; remove => _app.DocumentSavingAs -= value; }
        public event EventHandler<DocumentSavedAsEventArgs> DocumentSavedAs { add => _app.DocumentSavedAs += value; remove => _app.DocumentSavedAs -= value; }
        public event EventHandler<DocumentChangedEventArgs> DocumentChanged { add => _app.DocumentChanged += value; remove => _app.DocumentChanged -= value; }
        public event EventHandler<FailuresProcessingEventArgs> FailuresProcessing { add => _app.FailuresProcessing += value; remove => _app.FailuresProcessing -= value; }
        public event EventHandler<ApplicationInitializedEventArgs> ApplicationInitialized { add => _app.ApplicationInitialized += value; remove => _app.ApplicationInitialized -= value; }
    }
}
