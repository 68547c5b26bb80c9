// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// FilteredElementCollector: the document's elements (or a given set of them) passed through filters, in id order (in a
// family document, without the family's own types).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class FilteredElementCollector : IEnumerable<Element>
    {
        private readonly Document _doc;
        private readonly HashSet<int> _only;
        private readonly List<Func<Element, bool>> _filters = new List<Func<Element, bool>>();

        public FilteredElementCollector(Document document) { _doc = document; }
        public FilteredElementCollector(Document document, ICollection<ElementId> elementIds)
        {
            _doc = document;
            _only = new HashSet<int>(elementIds.Select(i => i.IntegerValue));
        }

        /// <summary>Elements of the class or of a class derived from it.</summary>
        public FilteredElementCollector OfClass(Type type) => Where(type.IsInstanceOfType);
        public FilteredElementCollector OfCategory(BuiltInCategory category) => Where(e => e.Category?.BuiltIn == category);
        public FilteredElementCollector WhereElementIsElementType() => Where(e => e is ElementType);
        public FilteredElementCollector WherePasses(ElementFilter filter) => Where(filter.Passes);

        private FilteredElementCollector Where(Func<Element, bool> f) { _filters.Add(f); return this; }

        private IEnumerable<Element> Run()
        {
            if (_filters.Count == 0 && _only == null)
                throw new Exceptions.InvalidOperationException("The collector has no filter applied.");
            // in a family document the family's own types are its FamilyManager's, not elements of the document
            var own = _doc.OwnerFamily?.Id;
            return _doc.Elements.Values.Where(e => (_only == null || _only.Contains(e.Id.IntegerValue)) && !(own != null && e is FamilySymbol s && s.FamilyId == own)
                                                   && _filters.All(f => f(e))).ToList();
        }

        public IList<Element> ToElements() => Run().ToList();
        public ICollection<ElementId> ToElementIds() => Run().Select(e => e.Id).ToList();
        public Element FirstElement() => Run().FirstOrDefault();
        public ElementId FirstElementId() => Run().FirstOrDefault()?.Id ?? ElementId.InvalidElementId;
        public int GetElementCount() => Run().Count();
        public FilteredElementIterator GetElementIterator() => new FilteredElementIterator(Run().ToList());
        public IEnumerator<Element> GetEnumerator() => Run().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public partial class FilteredElementIterator : IEnumerator<Element>
    {
        private readonly List<Element> _items;
        private int _at = -1;
        internal FilteredElementIterator(List<Element> items) { _items = items; }
        public Element Current => _items[_at];
        object IEnumerator.Current => Current;
        public bool MoveNext() => ++_at < _items.Count;
        public void Reset() => _at = -1;
        public void Dispose() { }
    }

    public abstract partial class ElementFilter
    {
        internal abstract bool Passes(Element e);
    }

    /// <summary>A filter that looks only at what an element records, not at its geometry.</summary>
    public abstract partial class ElementQuickFilter : ElementFilter { }

    /// <summary>A filter that has to work the element's geometry out.</summary>
    public abstract partial class ElementSlowFilter : ElementFilter { }

    /// <summary>Elements that hold data of the given extensible-storage schema.</summary>
    public partial class ExtensibleStorageFilter : ElementQuickFilter
    {
        private readonly Guid _schemaGuid;
        public ExtensibleStorageFilter(Guid schemaGuid) { _schemaGuid = schemaGuid; }
        internal override bool Passes(Element e) => e.Entities.ContainsKey(_schemaGuid);
    }

    /// <summary>Elements whose body shares volume with the solid (touching does not count).</summary>
    public partial class ElementIntersectsSolidFilter : ElementSlowFilter
    {
        private readonly Solid _solid;
        public ElementIntersectsSolidFilter(Solid solid) { _solid = solid; }
        internal override bool Passes(Element e) => e.BuildGeometry().OfType<Solid>().Any(s => s.Intersects(_solid));
    }
}
