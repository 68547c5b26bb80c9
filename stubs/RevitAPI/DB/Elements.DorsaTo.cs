// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 012 DorsaTo (RingAndCasingClass) and 041 call: an arc on a plane, the GUID of a new shared parameter, the
// groups of a shared parameter file as a typed list, and whether the model is workshared.
// What 012's chamfer and manual-avoidance tools call: transaction groups, and the document's undo history of committed
// transactions (the host's undo list, which the host's quick access toolbar shows and undoes: stubs/UIFramework).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

// the host's quick access toolbar (stubs/UIFramework) shows and undoes the active document's undo list
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("UIFramework")]

namespace Autodesk.Revit.DB
{
    public partial class Arc
    {
        /// <summary>The arc on the plane about its origin, from <paramref name="startAngle"/> to <paramref name="endAngle"/>
        /// (radians, measured from the plane's X direction).</summary>
        public static Arc Create(Plane plane, double radius, double startAngle, double endAngle) =>
            Create(plane.Origin, radius, startAngle, endAngle, plane.XVec, plane.YVec);
    }

    public partial class ExternalDefinitionCreationOptions
    {
        /// <summary>The shared parameter's GUID (empty: a new one is made).</summary>
        public System.Guid GUID { get; set; }
    }

    public partial class DefinitionGroups : IEnumerable<DefinitionGroup>
    {
        IEnumerator<DefinitionGroup> IEnumerable<DefinitionGroup>.GetEnumerator() => Items.GetEnumerator();
    }
}

namespace Autodesk.Revit.DB
{
    public partial class Document
    {
        /// <summary>Whether the model is shared among users (worksharing): model files here never are.</summary>
        public bool IsWorkshared => false;
    }
}

namespace Autodesk.Revit.DB
{
    public partial class Document
    {
        /// <summary>One entry of the undo list: a committed transaction (or an assimilated group) and how to undo it,
        /// latest change first.</summary>
        internal sealed class UndoStep
        {
            internal string Name;
            internal List<Action> Undo;
        }

        /// <summary>The undo list, oldest first. As in the host, every committed transaction makes an entry, also one
        /// that changed nothing.</summary>
        internal readonly List<UndoStep> UndoHistory = new List<UndoStep>();

        /// <summary>The innermost open transaction group.</summary>
        internal TransactionGroup OpenGroup;

        /// <summary>Called as a transaction commits: its changes become the latest entry of the undo list.</summary>
        internal void Committed(string name, IEnumerable<Action> undo) =>
            UndoHistory.Add(new UndoStep { Name = name ?? "", Undo = undo.ToList() });

        /// <summary>The names of the undo list's entries, oldest first.</summary>
        internal List<string> UndoNames() => UndoHistory.Select(u => u.Name).ToList();

        /// <summary>Undoes the latest <paramref name="count"/> entries of the undo list (what the user does with the
        /// host's undo button); no transaction or transaction group may be open.</summary>
        internal void UndoLatest(int count)
        {
            if (OpenTransaction != null || OpenGroup != null) throw new Exceptions.InvalidOperationException("A transaction is open.");
            if (count < 0 || count > UndoHistory.Count) throw new Exceptions.ArgumentOutOfRangeException(nameof(count));
            for (var i = 0; i < count; i++)
            {
                var step = UndoHistory[UndoHistory.Count - 1];
                UndoHistory.RemoveAt(UndoHistory.Count - 1);
                foreach (var undo in step.Undo) undo();
                if (step.Undo.Count > 0) IsModified = true;
            }
        }
    }

    /// <summary>Transactions that stay or go together. Committed, the group leaves their entries in the undo list;
    /// assimilated, it makes them one entry under the group's name; rolled back, it undoes them and drops their
    /// entries. Groups may nest.</summary>
    public partial class TransactionGroup : IDisposable
    {
        private readonly Document _doc;
        private string _name;
        private int _mark;
        private TransactionGroup _outer;
        private TransactionStatus _status = TransactionStatus.Uninitialized;

        public TransactionGroup(Document document) : this(document, "") { }
        public TransactionGroup(Document document, string name) { _doc = document ?? throw new Exceptions.ArgumentNullException(nameof(document)); _name = name; }

        public TransactionStatus Start()
        {
            if (_status == TransactionStatus.Started) throw new Exceptions.InvalidOperationException("The transaction group has already been started.");
            if (_doc.OpenTransaction != null) throw new Exceptions.InvalidOperationException("A transaction is open in this document.");
            _mark = _doc.UndoHistory.Count;
            _outer = _doc.OpenGroup;
            _doc.OpenGroup = this;
            return _status = TransactionStatus.Started;
        }
        public TransactionStatus Start(string name) { _name = name; return Start(); }

        /// <summary>Ends the group: hands back the undo list's entries made while it was open, taken off the list.</summary>
        private List<Document.UndoStep> Close()
        {
            if (_status != TransactionStatus.Started) throw new Exceptions.InvalidOperationException("The transaction group has not been started.");
            if (_doc.OpenGroup != this) throw new Exceptions.InvalidOperationException("An inner transaction group is still open.");
            if (_doc.OpenTransaction != null) throw new Exceptions.InvalidOperationException("A transaction of the group is still open.");
            _doc.OpenGroup = _outer;
            var steps = _doc.UndoHistory.Skip(_mark).ToList();
            _doc.UndoHistory.RemoveRange(_mark, steps.Count);
            steps.Reverse();
            return steps;
        }

        public TransactionStatus Commit()
        {
            var steps = Close();
            steps.Reverse();
            _doc.UndoHistory.AddRange(steps);
            return _status = TransactionStatus.Committed;
        }

        public TransactionStatus Assimilate()
        {
            _doc.Committed(_name, Close().SelectMany(s => s.Undo));
            return _status = TransactionStatus.Committed;
        }

        public TransactionStatus RollBack()
        {
            foreach (var undo in Close().SelectMany(s => s.Undo)) undo();
            return _status = TransactionStatus.RolledBack;
        }

        public TransactionStatus GetStatus() => _status;
        public bool HasStarted() => _status == TransactionStatus.Started;

        /// <summary>An open group that is disposed is rolled back.</summary>
        public void Dispose() { if (_status == TransactionStatus.Started && _doc.OpenGroup == this && _doc.OpenTransaction == null) RollBack(); }
    }

    public partial class ElementSet
    {
        public ElementSetIterator ForwardIterator() => new ElementSetIterator(Items.ToList());
    }

    public partial class ElementSetIterator : IEnumerator
    {
        private readonly List<Element> _items;
        private int _at = -1;
        internal ElementSetIterator(List<Element> items) { _items = items; }
        public object Current => _items[_at];
        public bool MoveNext() => ++_at < _items.Count;
        public void Reset() => _at = -1;
    }
}
