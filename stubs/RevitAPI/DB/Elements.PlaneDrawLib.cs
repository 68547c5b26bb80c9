// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 055 PlaneDrawLib calls: view filters (a named rule filter on categories that a view applies with its own
// overrides and visibility; 楼板填充 colours slabs by offset or type name through them), their equals rules, the
// invalid colour that means "no colour override", and the browser view types; for 导出图纸 (ExportSheet) the DWG
// export's colour mode and the schedules placed on sheets; for 图名 (DrawNameLogoClass) a view's origin, a transform's
// determinant and line-based view-specific instances.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class XYZ
    {
        public XYZ Add(XYZ source) => this + source;
    }

    public partial class Color
    {
        private bool _invalid;
        /// <summary>The colour that stands for none (an override that is not set).</summary>
        public static Color InvalidColorValue => new Color(0, 0, 0) { _invalid = true };
        public bool IsValid => !_invalid;
    }

    /// <summary>A filter a view can apply (a rule filter here).</summary>
    public partial class FilterElement : Element
    {
        internal FilterElement() : base(BuiltInCategory.INVALID) { }
    }

    public partial class ParameterFilterElement
    {
        private List<FilterRule> _rules = new List<FilterRule>();

        /// <summary>A new filter of the given categories with no rules yet; its name must be new among the filters.</summary>
        public static ParameterFilterElement Create(Document document, string name, ICollection<ElementId> categories)
        {
            if (document == null) throw new Exceptions.ArgumentNullException(nameof(document));
            if (string.IsNullOrEmpty(name) || document.Elements.Values.OfType<FilterElement>().Any(f => f.Name == name))
                throw new Exceptions.ArgumentException("The name of the filter is empty or already in use.");
            var p = new ParameterFilterElement();
            p.LoadName(name);
            p.Categories.AddRange(categories);
            return document.Add(p);
        }

        /// <summary>The rules (all must hold) that an element of the filter's categories must pass.</summary>
        public void SetRules(IList<FilterRule> rules)
        {
            var old = _rules; var oldFilter = Filter;
            Document?.Journal(() => { _rules = old; Filter = oldFilter; });
            _rules = rules.ToList();
            Filter = null;
            foreach (var r in _rules)
                Filter = Filter == null ? (ElementFilter)new ElementParameterFilter(r) : new LogicalAndFilter(Filter, new ElementParameterFilter(r));
        }
        public IList<FilterRule> GetRules() => _rules.ToList();
    }

    /// <summary>Compares a text parameter with a text (the type name for ALL_MODEL_TYPE_NAME).</summary>
    public partial class FilterStringRule : FilterRule
    {
        private readonly ElementId _parameter;
        private readonly string _value;
        private readonly bool _caseSensitive;
        internal FilterStringRule(ElementId parameter, string value, bool caseSensitive) { _parameter = parameter; _value = value; _caseSensitive = caseSensitive; }
        public string RuleString => _value;
        internal override bool Matches(Element e)
        {
            var text = _parameter.IntegerValue == (int)BuiltInParameter.ALL_MODEL_TYPE_NAME
                ? e.Document?.GetElement(e.GetTypeId())?.Name
                : new ParameterValueProvider(_parameter).GetValue(e) as string;
            return text != null && string.Equals(text, _value, _caseSensitive ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase);
        }
    }

    /// <summary>Compares a number parameter with a number, within epsilon.</summary>
    public partial class FilterDoubleRule : FilterRule
    {
        private readonly ElementId _parameter;
        private readonly double _value, _epsilon;
        internal FilterDoubleRule(ElementId parameter, double value, double epsilon) { _parameter = parameter; _value = value; _epsilon = epsilon; }
        public double RuleValue => _value;
        public double Epsilon => _epsilon;
        internal override bool Matches(Element e)
        {
            var v = new ParameterValueProvider(_parameter).GetValue(e);
            return (v is double d || v is int i && (d = i) == i) && Math.Abs(d - _value) <= _epsilon;
        }
    }

    public static partial class ParameterFilterRuleFactory
    {
        public static FilterRule CreateEqualsRule(ElementId parameter, string value, bool caseSensitive) =>
            new FilterStringRule(parameter, value, caseSensitive);
        public static FilterRule CreateEqualsRule(ElementId parameter, double value, double epsilon) =>
            new FilterDoubleRule(parameter, value, epsilon);
    }

    public partial class View
    {
        private readonly List<int> _filters = new List<int>();
        private readonly Dictionary<int, OverrideGraphicSettings> _filterOverrides = new Dictionary<int, OverrideGraphicSettings>();
        private readonly Dictionary<int, bool> _filterVisibility = new Dictionary<int, bool>();

        /// <summary>The filters the view applies, in the order they were added.</summary>
        public ICollection<ElementId> GetFilters() =>
            _filters.Where(i => Document?.GetElement(new ElementId(i)) is FilterElement).Select(i => new ElementId(i)).ToList();
        public bool IsFilterApplied(ElementId filterElementId) => GetFilters().Contains(filterElementId);

        public void AddFilter(ElementId filterElementId)
        {
            if (!(Document?.GetElement(filterElementId) is FilterElement)) throw new Exceptions.ArgumentException("The id is not a filter.");
            if (IsFilterApplied(filterElementId)) throw new Exceptions.ArgumentException("The filter is applied to the view already.");
            var k = filterElementId.IntegerValue;
            Document.Journal(() => { _filters.Remove(k); _filterOverrides.Remove(k); _filterVisibility.Remove(k); });
            _filters.Remove(k); _filterOverrides.Remove(k); _filterVisibility.Remove(k);
            _filters.Add(k);
        }

        public void RemoveFilter(ElementId filterElementId)
        {
            if (!IsFilterApplied(filterElementId)) throw new Exceptions.ArgumentException("The filter is not applied to the view.");
            var k = filterElementId.IntegerValue;
            var at = _filters.IndexOf(k);
            var hadO = _filterOverrides.TryGetValue(k, out var o);
            var hadV = _filterVisibility.TryGetValue(k, out var v);
            Document?.Journal(() => { _filters.Insert(at, k); if (hadO) _filterOverrides[k] = o; if (hadV) _filterVisibility[k] = v; });
            _filters.Remove(k); _filterOverrides.Remove(k); _filterVisibility.Remove(k);
        }

        public OverrideGraphicSettings GetFilterOverrides(ElementId filterElementId)
        {
            if (!IsFilterApplied(filterElementId)) throw new Exceptions.ArgumentException("The filter is not applied to the view.");
            return _filterOverrides.TryGetValue(filterElementId.IntegerValue, out var o) ? new OverrideGraphicSettings(o) : new OverrideGraphicSettings();
        }

        public void SetFilterOverrides(ElementId filterElementId, OverrideGraphicSettings overrides)
        {
            if (!IsFilterApplied(filterElementId)) throw new Exceptions.ArgumentException("The filter is not applied to the view.");
            var k = filterElementId.IntegerValue;
            var had = _filterOverrides.TryGetValue(k, out var old);
            Document?.Journal(() => { if (had) _filterOverrides[k] = old; else _filterOverrides.Remove(k); });
            _filterOverrides[k] = new OverrideGraphicSettings(overrides);
        }

        /// <summary>Whether the elements that pass the filter show in the view (they do unless set otherwise).</summary>
        public bool GetFilterVisibility(ElementId filterElementId)
        {
            if (!IsFilterApplied(filterElementId)) throw new Exceptions.ArgumentException("The filter is not applied to the view.");
            return !_filterVisibility.TryGetValue(filterElementId.IntegerValue, out var v) || v;
        }

        public void SetFilterVisibility(ElementId filterElementId, bool visibility)
        {
            if (!IsFilterApplied(filterElementId)) throw new Exceptions.ArgumentException("The filter is not applied to the view.");
            var k = filterElementId.IntegerValue;
            var had = _filterVisibility.TryGetValue(k, out var old);
            Document?.Journal(() => { if (had) _filterVisibility[k] = old; else _filterVisibility.Remove(k); });
            _filterVisibility[k] = visibility;
        }
    }

    /// <summary>How a DWG export colours its layers.</summary>
    public enum ExportColorMode { IndexColors = 0, TrueColor = 1, TrueColorPerView = 2 }

    public partial class DWGExportOptions
    {
        public ExportColorMode Colors { get; set; } = ExportColorMode.IndexColors;
    }

    /// <summary>A schedule placed on a sheet; a title block's revision schedule is one of them.</summary>
    public partial class ScheduleSheetInstance : Element
    {
        internal ScheduleSheetInstance() : base(BuiltInCategory.INVALID) { }
        public bool IsTitleblockRevisionSchedule { get; internal set; }
    }

    public partial class View
    {
        internal XYZ OriginOf;
        /// <summary>The origin of the view's plane: for a plan, the model origin at its level's elevation.</summary>
        public XYZ Origin => this is ViewPlan p ? new XYZ(0, 0, p.GenLevel?.Elevation ?? 0) : (OriginOf ?? XYZ.Zero);
    }

    public partial class Transform
    {
        /// <summary>The determinant of the basis (negative for a mirrored transform).</summary>
        public double Determinant => BasisX.DotProduct(BasisY.CrossProduct(BasisZ));
    }

}

namespace Autodesk.Revit.Creation
{
    using Autodesk.Revit.DB;
    public partial class Document
    {
        /// <summary>A line-based view-specific instance (a detail or annotation family) along the line in the view.</summary>
        public FamilyInstance NewFamilyInstance(Line line, FamilySymbol symbol, View specView)
        {
            if (line == null || symbol == null || specView == null) throw new Exceptions.ArgumentNullException(line == null ? "line" : symbol == null ? "symbol" : "specView");
            var fi = new FamilyInstance(symbol, DB.Structure.StructuralType.NonStructural) { OwnerViewId = specView.Id };
            fi.TakeFamilyParameters(symbol);
            fi.Location = new LocationCurve(line) { Owner = fi };
            return _doc.Add(fi);
        }
    }
}
