// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// The document: elements held by id in memory, changed only inside a transaction, which keeps or undoes the changes;
// read from and written to the stand-in's model file (ModelFile.cs).
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.ApplicationServices;

namespace Autodesk.Revit.DB
{
    public partial class ElementId
    {
        public ElementId(int id) { IntegerValue = id; }
        public ElementId(BuiltInCategory id) { IntegerValue = (int)id; }
        public ElementId(BuiltInParameter id) { IntegerValue = (int)id; }
        public int IntegerValue { get; }
        public static ElementId InvalidElementId { get; } = new ElementId(-1);
        public override bool Equals(object obj) => obj is ElementId o && o.IntegerValue == IntegerValue;
        public override int GetHashCode() => IntegerValue;
        public override string ToString() => IntegerValue.ToString(System.Globalization.CultureInfo.InvariantCulture);
        public static bool operator ==(ElementId a, ElementId b) => ReferenceEquals(a, b) || (!ReferenceEquals(a, null) && a.Equals(b));
        public static bool operator !=(ElementId a, ElementId b) => !(a == b);
    }

    /// <summary>A category; one object per built-in category, its id the category's number.</summary>
    public partial class Category
    {
        private static readonly Dictionary<BuiltInCategory, Category> All = new Dictionary<BuiltInCategory, Category>();
        private Category(BuiltInCategory bic) { Id = new ElementId(bic); Name = bic.ToString().Replace("OST_", ""); }
        public ElementId Id { get; }
        public string Name { get => HostName(); private set => _builtInName = value; }
        internal BuiltInCategory BuiltIn => (BuiltInCategory)Id.IntegerValue;
        internal static Category Of(BuiltInCategory bic)
        {
            if (bic == BuiltInCategory.INVALID) return null;
            lock (All)
            {
                if (!All.TryGetValue(bic, out var c)) All[bic] = c = new Category(bic);
                return c;
            }
        }
    }

    public enum TransactionStatus { Uninitialized = 0, Started = 1, RolledBack = 2, Committed = 3, Pending = 4, Error = 5, Proceed = 6 }

    /// <summary>A change to one document. Changes made between <see cref="Start()"/> and <see cref="Commit"/> stay;
    /// <see cref="RollBack"/> undoes them. Only one transaction is open per document at a time.</summary>
    public partial class Transaction : IDisposable
    {
        private readonly Document _doc;
        private string _name;
        private TransactionStatus _status = TransactionStatus.Uninitialized;
        internal readonly Stack<Action> Undo = new Stack<Action>();

        public Transaction(Document document) : this(document, "") { }
        public Transaction(Document document, string name) { _doc = document ?? throw new Exceptions.ArgumentNullException(nameof(document)); _name = name; }

        public TransactionStatus Start()
        {
            if (_status == TransactionStatus.Started) throw new Exceptions.InvalidOperationException("The transaction has already been started.");
            if (_doc.OpenTransaction != null) throw new Exceptions.InvalidOperationException("Another transaction is open in this document.");
            Undo.Clear();
            _doc.OpenTransaction = this;
            return _status = TransactionStatus.Started;
        }
        public TransactionStatus Start(string name) { _name = name; return Start(); }

        public TransactionStatus Commit()
        {
            if (_status != TransactionStatus.Started) throw new Exceptions.InvalidOperationException("The transaction has not been started.");
            var changed = Undo.Count > 0;
            if (changed) _doc.IsModified = true;
            _doc.Committed(_name, Undo);   // the host's undo list (Elements.DorsaTo.cs)
            Undo.Clear();
            _doc.OpenTransaction = null;
            _status = TransactionStatus.Committed;
            if (changed) _doc.Application?.RaiseDocumentChanged(_doc);
            return _status;
        }

        public TransactionStatus RollBack()
        {
            if (_status != TransactionStatus.Started) throw new Exceptions.InvalidOperationException("The transaction has not been started.");
            while (Undo.Count > 0) Undo.Pop()();
            _doc.OpenTransaction = null;
            return _status = TransactionStatus.RolledBack;
        }

        public TransactionStatus GetStatus() => _status;

        /// <summary>An open transaction that is disposed is rolled back.</summary>
        public void Dispose() { if (_status == TransactionStatus.Started) RollBack(); }
    }

    public partial class Document
    {
        internal readonly SortedDictionary<int, Element> Elements = new SortedDictionary<int, Element>();
        internal readonly HashSet<long> Joins = new HashSet<long>();
        internal Transaction OpenTransaction;
        internal int NextId = 1;
        internal readonly string Episode = Guid.NewGuid().ToString();

        internal Document(Application app, string pathName)
        {
            Application = app;
            PathName = pathName ?? "";
            Create = new Creation.Document(this);
        }

        public Application Application { get; }
        public Creation.Document Create { get; }
        public string PathName { get; internal set; }
        internal bool IsModified;
        public ProjectInfo ProjectInformation => Elements.Values.OfType<ProjectInfo>().FirstOrDefault();

        public Element GetElement(ElementId id) => id != null && Elements.TryGetValue(id.IntegerValue, out var e) ? e : null;
        public Element GetElement(string uniqueId) => Elements.Values.FirstOrDefault(e => e.UniqueId == uniqueId);
        public Element GetElement(Reference reference) => GetElement(reference?.ElementId);

        /// <summary>Records how to undo a change. Changes need an open transaction.</summary>
        internal void Journal(Action undo)
        {
            if (OpenTransaction == null)
                throw new Exceptions.ModificationOutsideTransactionException("Attempt to modify the model outside of transaction.");
            OpenTransaction.Undo.Push(undo);
        }

        /// <summary>Adds a new element (inside a transaction) and gives it the next free id.</summary>
        internal T Add<T>(T e) where T : Element
        {
            Journal(() => { Elements.Remove(e.Id.IntegerValue); e.Document = null; });
            Place(e, NextId);
            return e;
        }

        /// <summary>Puts an element into the model under a given id (also used while a model file is read).</summary>
        internal void Place(Element e, int id)
        {
            e.Document = this;
            e.Id = new ElementId(id);
            if (e.UniqueId == null) e.UniqueId = Episode + "-" + id.ToString("x8");
            Elements[id] = e;
            if (id >= NextId) NextId = id + 1;
        }

        public ICollection<ElementId> Delete(ElementId elementId) => Delete(new List<ElementId> { elementId });

        /// <summary>Deletes the elements and what stands on them: instances of a deleted type, types of a deleted
        /// family, elements hosted by, or placed on, a deleted element.</summary>
        public ICollection<ElementId> Delete(ICollection<ElementId> elementIds)
        {
            var gone = new List<ElementId>();
            var queue = new Queue<ElementId>(elementIds);
            while (queue.Count > 0)
            {
                var id = queue.Dequeue();
                var e = GetElement(id);
                if (e == null || gone.Contains(id)) continue;
                gone.Add(id);
                foreach (var d in Elements.Values.Where(x => x.DependsOn(id)).ToList()) queue.Enqueue(d.Id);
            }
            foreach (var id in gone)
            {
                var e = Elements[id.IntegerValue];
                var ports = (e as MEPCurve)?.ConnectorManager ?? (e as FamilyInstance)?.MEPModel?.ConnectorManager;
                if (ports != null) foreach (var c in ports.List) foreach (var other in c.Links.ToList()) c.DisconnectFrom(other);
                Journal(() => { Elements[e.Id.IntegerValue] = e; e.Document = this; });
                Elements.Remove(id.IntegerValue);
                e.Document = null;
            }
            foreach (var key in Joins.Where(k => gone.Any(g => JoinKeyHas(k, g.IntegerValue))).ToList())
            {
                Joins.Remove(key);
                Journal(() => Joins.Add(key));
            }
            return gone;
        }

        internal static long JoinKey(int a, int b) => a < b ? ((long)a << 32) | (uint)b : ((long)b << 32) | (uint)a;
        private static bool JoinKeyHas(long key, int id) => (int)(key >> 32) == id || (int)(key & 0xFFFFFFFF) == id;

        /// <summary>Writes the model file to <see cref="PathName"/>.</summary>
        public void Save()
        {
            if (string.IsNullOrEmpty(PathName)) throw new Exceptions.InvalidOperationException("The document has never been saved.");
            if (OpenTransaction != null) throw new Exceptions.InvalidOperationException("A transaction is open.");
            Application?.RaiseDocumentSaving(this);
            ModelFile.Write(this, PathName);
            IsModified = false;
            Application?.RaiseDocumentSaved(this);
        }

        public void SaveAs(string filepath)
        {
            if (OpenTransaction != null) throw new Exceptions.InvalidOperationException("A transaction is open.");
            Application?.RaiseDocumentSavingAs(this);
            ModelFile.Write(this, filepath);
            PathName = filepath;
            IsModified = false;
            Application?.RaiseDocumentSavedAs(this);
        }
    }
}
