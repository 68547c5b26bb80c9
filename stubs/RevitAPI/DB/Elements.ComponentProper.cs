// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 014 ComponentProper calls: the filter of types (or, inverted, of instances) and the collector of what a view
// shows. A model file marks a parameter of the program's own as a shared one with shared="true" on its <Param>.
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>Element types; inverted, every element that is not a type.</summary>
    public partial class ElementIsElementTypeFilter : ElementQuickFilter
    {
        private readonly bool _inverted;
        public ElementIsElementTypeFilter() : this(false) { }
        public ElementIsElementTypeFilter(bool inverted) { _inverted = inverted; }
        internal override bool Passes(Element e) => (e is ElementType) != _inverted;
    }

    public partial class FilteredElementCollector
    {
        /// <summary>What the view shows: the elements of the model and those drawn in this view (not in another one),
        /// without types, the elements hidden in the view and those of the categories hidden in it.</summary>
        public FilteredElementCollector(Document document, ElementId viewId) : this(document)
        {
            var view = document.GetElement(viewId) as View
                       ?? throw new Exceptions.ArgumentException("The id is not the id of a view.");
            Where(e => !(e is ElementType) && e != view
                       && (e.OwnerViewId == ElementId.InvalidElementId || e.OwnerViewId == viewId)
                       && !view.HiddenElements.Contains(e.Id.IntegerValue)
                       && (e.Category == null || e.Category[view]));
        }
    }
}
