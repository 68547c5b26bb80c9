// Stand-in for the Revit UI API (RevitAPIUI.dll), written from the calls this program makes; not the maker's code.
// What 047 PeltaTia calls: selection filters, the active and open views of a document, showing elements, and
// disposing an external event.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.UI.Selection
{
    /// <summary>Decides which elements (and which references on them) a pick may take.</summary>
    public partial interface ISelectionFilter
    {
        bool AllowElement(Element elem);
        bool AllowReference(Reference reference, XYZ position);
    }
}

namespace Autodesk.Revit.UI
{
    public partial class UIDocument
    {
        /// <summary>The document's active view; setting it makes another view of the document active.</summary>
        public View ActiveView
        {
            get => Document.ActiveView;
            set
            {
                if (value == null || value.Document != Document) throw new Autodesk.Revit.Exceptions.ArgumentException("The view is not a view of this document.");
                Document.ActiveViewSet = value;
            }
        }

        /// <summary>The open view windows: here the active view's.</summary>
        public IList<UIView> GetOpenUIViews()
        {
            var view = Document.ActiveView;
            return view == null ? new List<UIView>() : new List<UIView> { new UIView(view) };
        }

        /// <summary>Zooms the active view to the elements. The stand-in draws no view, so it only checks that they
        /// are elements of the document.</summary>
        public void ShowElements(ICollection<ElementId> elementIds)
        {
            if (elementIds == null || elementIds.Count == 0 || elementIds.Any(id => Document.GetElement(id) == null))
                throw new Autodesk.Revit.Exceptions.ArgumentException("The elements are not elements of this document.");
        }
    }

    /// <summary>The window of one open view.</summary>
    public partial class UIView
    {
        internal UIView(View view) { ViewId = view.Id; }
        public ElementId ViewId { get; }
        internal XYZ ZoomMin, ZoomMax;

        /// <summary>Shows the box between the two corners (the stand-in keeps the corners; it draws nothing).</summary>
        public void ZoomAndCenterRectangle(XYZ viewCorner1, XYZ viewCorner2)
        {
            ZoomMin = viewCorner1 ?? throw new Autodesk.Revit.Exceptions.ArgumentNullException(nameof(viewCorner1));
            ZoomMax = viewCorner2 ?? throw new Autodesk.Revit.Exceptions.ArgumentNullException(nameof(viewCorner2));
        }
    }

    public partial class ExternalEvent : IDisposable
    {
        /// <summary>Releases the event; the stand-in holds nothing for it.</summary>
        public void Dispose() { }
    }
}
