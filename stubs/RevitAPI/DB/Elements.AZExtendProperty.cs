// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Members that 063 AZExtendProperty calls: level and parameter-rule filters, collector intersection, the parameter
// iterator, and the extensible-storage checks.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB.ExtensibleStorage;

namespace Autodesk.Revit.DB
{
    public partial class FilteredElementCollector
    {
        /// <summary>Keeps only the elements that the other collector also yields.</summary>
        public FilteredElementCollector IntersectWith(FilteredElementCollector other)
        {
            var ids = new HashSet<int>(other.ToElementIds().Select(i => i.IntegerValue));
            return Where(e => ids.Contains(e.Id.IntegerValue));
        }
    }

    /// <summary>Elements on the given level.</summary>
    public partial class ElementLevelFilter : ElementQuickFilter
    {
        private readonly ElementId _levelId;
        public ElementLevelFilter(ElementId levelId) { _levelId = levelId; }
        internal override bool Passes(Element e) => e.LevelId == _levelId;
    }

    /// <summary>Reads one parameter of an element for a filter rule (ELEM_TYPE_PARAM: the element's type id).</summary>
    public partial class ParameterValueProvider
    {
        private readonly ElementId _parameterId;
        public ParameterValueProvider(ElementId parameter) { _parameterId = parameter; }
        public ElementId Parameter => _parameterId;
        internal object GetValue(Element e)
        {
            if (_parameterId.IntegerValue == (int)BuiltInParameter.ELEM_TYPE_PARAM) return e.GetTypeId();
            var p = e.Parameters.Cast<Parameter>().FirstOrDefault(x => x.Id.IntegerValue == _parameterId.IntegerValue);
            return p?.Value;
        }
    }

    public abstract partial class FilterNumericRuleEvaluator
    {
        internal abstract bool Evaluate(int compared);
    }

    /// <summary>The parameter's value equals the rule's value.</summary>
    public partial class FilterNumericEquals : FilterNumericRuleEvaluator
    {
        internal override bool Evaluate(int compared) => compared == 0;
    }

    public partial class FilterRule
    {
        internal virtual bool Matches(Element e) => false;
    }

    /// <summary>Compares an element-id parameter with an element id.</summary>
    public partial class FilterElementIdRule : FilterRule
    {
        private readonly ParameterValueProvider _provider;
        private readonly FilterNumericRuleEvaluator _evaluator;
        private readonly ElementId _value;
        public FilterElementIdRule(ParameterValueProvider valueProvider, FilterNumericRuleEvaluator evaluator, ElementId ruleValue)
        {
            _provider = valueProvider; _evaluator = evaluator; _value = ruleValue;
        }
        internal override bool Matches(Element e)
        {
            if (!(_provider.GetValue(e) is ElementId id)) return false;
            return _evaluator.Evaluate(id.IntegerValue.CompareTo(_value.IntegerValue));
        }
    }

    /// <summary>Elements that pass the parameter rule.</summary>
    public partial class ElementParameterFilter : ElementSlowFilter
    {
        private readonly FilterRule _rule;
        public ElementParameterFilter(FilterRule rule) { _rule = rule; }
        internal override bool Passes(Element e) => _rule.Matches(e);
    }

    public partial class ParameterSet
    {
        public ParameterSetIterator ForwardIterator() => new ParameterSetIterator(Items.ToList());
    }

    public partial class ParameterSetIterator : IEnumerator
    {
        private readonly List<Parameter> _items;
        private int _at = -1;
        internal ParameterSetIterator(List<Parameter> items) { _items = items; }
        public object Current => _items[_at];
        public bool MoveNext() => ++_at < _items.Count;
        public void Reset() => _at = -1;
    }

    public partial class Parameter
    {
        /// <summary>Whether a value has been given to the parameter.</summary>
        public bool HasValue => Value != null;
    }
}

namespace Autodesk.Revit.DB.ExtensibleStorage
{
    public partial class SchemaBuilder
    {
        /// <summary>A schema needs a non-empty GUID.</summary>
        public static bool GUIDIsValid(Guid guid) => guid != Guid.Empty;
    }

    public partial class Entity
    {
        /// <summary>Whether the field belongs to this entity's schema.</summary>
        public bool RecognizedField(Field field) => field != null && Schema?.GetField(field.FieldName) != null;
    }
}
