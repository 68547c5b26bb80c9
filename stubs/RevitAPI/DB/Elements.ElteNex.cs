// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// What 061 ElteNex calls: a category's kind, a 3D view's section box and parts visibility, temporary hiding in a
// view, and the ids that a change of the document added.
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>What kind of category: model, annotation, analytical model, or none.</summary>
    public enum CategoryType { Invalid = 0, Model = 1, Annotation = 2, Internal = 3, AnalyticalModel = 4 }

    public enum PartsVisibility { Unset = -1, ShowPartsOnly = 0, ShowOriginalOnly = 1, ShowPartsAndOriginal = 2 }

    public partial class Category
    {
        /// <summary>Tags, dimensions, text, grids, levels and the like are annotation; the analytical categories are
        /// analytical model; every other category holds model elements.</summary>
        public CategoryType CategoryType
        {
            get
            {
                var name = BuiltIn.ToString();
                if (name.StartsWith("OST_Analytical")) return CategoryType.AnalyticalModel;
                if (name.EndsWith("Tags") || name.StartsWith("OST_Dimension") || name == "OST_TextNotes" || name == "OST_Grids"
                    || name == "OST_Grid" || name == "OST_Levels" || name == "OST_RevisionClouds" || name == "OST_Viewports" || name == "OST_TitleBlocks"
                    || name == "OST_AnnotationSymbols" || name == "OST_DetailComponents")
                    return CategoryType.Annotation;
                return CategoryType.Model;
            }
        }
    }

    public partial class View3D
    {
        private BoundingBoxXYZ _sectionBox;
        /// <summary>The section box; with none set, the box of the whole model.</summary>
        public BoundingBoxXYZ GetSectionBox()
        {
            if (_sectionBox != null) return _sectionBox;
            var boxes = Document.Elements.Values.Select(e => e.get_BoundingBox(null)).Where(b => b != null).ToList();
            if (boxes.Count == 0) return new BoundingBoxXYZ();
            return new BoundingBoxXYZ
            {
                Min = new XYZ(boxes.Min(b => b.Min.X), boxes.Min(b => b.Min.Y), boxes.Min(b => b.Min.Z)),
                Max = new XYZ(boxes.Max(b => b.Max.X), boxes.Max(b => b.Max.Y), boxes.Max(b => b.Max.Z)),
            };
        }
        /// <summary>Sets the section box (inside a transaction).</summary>
        public void SetSectionBox(BoundingBoxXYZ box)
        {
            var before = _sectionBox;
            Document.Journal(() => _sectionBox = before);
            _sectionBox = box;
        }
        public PartsVisibility PartsVisibility { get; set; } = PartsVisibility.ShowPartsAndOriginal;
    }

    public partial class View
    {
        internal HashSet<int> TemporaryHidden = new HashSet<int>();
        /// <summary>Hides the elements for the time being (no transaction needed).</summary>
        public void HideElementsTemporary(ICollection<ElementId> elementIds)
        {
            foreach (var id in elementIds) TemporaryHidden.Add(id.IntegerValue);
        }
    }

    public partial class Document
    {
        internal int AddedMark = 1;
    }
}

namespace Autodesk.Revit.DB.Events
{
    public partial class DocumentChangedEventArgs
    {
        private ICollection<ElementId> _added;
        /// <summary>The elements that the document gained since the change reported before this one.</summary>
        public ICollection<ElementId> GetAddedElementIds()
        {
            if (_added != null) return _added;
            var doc = GetDocument();
            _added = doc.Elements.Keys.Where(k => k >= doc.AddedMark).Select(k => new ElementId(k)).ToList();
            doc.AddedMark = doc.NextId;
            return _added;
        }
    }
}

namespace Autodesk.Revit.DB
{
    /// <summary>The type of a fabrication part.</summary>
    public partial class FabricationPartType : ElementType
    {
        internal FabricationPartType() : base(BuiltInCategory.OST_FabricationPipework) { }
    }
}

namespace Autodesk.Revit.DB.Electrical
{
    /// <summary>A wire drawn in a plan (an annotation-like MEP element): 061 collects them by class.</summary>
    public partial class Wire : Element
    {
        internal Wire() : base(BuiltInCategory.OST_Wire) { }
    }

    public partial class WireType : ElementType
    {
        internal WireType() : base(BuiltInCategory.OST_Wire) { }
    }

    public partial class CableTrayType : MEPCurveType
    {
        internal CableTrayType() : base(BuiltInCategory.OST_CableTray) { }
    }
}

namespace Autodesk.Revit.DB.Plumbing
{
    public partial class FlexPipeType : ElementType
    {
        internal FlexPipeType() : base(BuiltInCategory.OST_FlexPipeCurves) { }
    }
}

namespace Autodesk.Revit.DB.Mechanical
{
    public partial class FlexDuctType : ElementType
    {
        internal FlexDuctType() : base(BuiltInCategory.OST_FlexDuctCurves) { }
    }
}
