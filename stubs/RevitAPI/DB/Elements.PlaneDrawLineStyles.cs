// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Additions for 055 PlaneDrawLib (second pass): a sketch plane on a level by the level's id, the line style a curve
// is given (CurveElement.LineStyle's setter keeps it here) and a subcategory's line style by the subcategory's name, the
// references on a family instance's sides, detail lines in a family document.
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class SketchPlane
    {
        /// <summary>A sketch plane on the level of that id (the horizontal plane at its elevation).</summary>
        public static SketchPlane Create(Document document, ElementId levelId)
        {
            if (!(document?.GetElement(levelId) is Level level)) throw new Exceptions.ArgumentException("The id is of no level of the document.");
            return Create(document, new Plane(XYZ.BasisZ, new XYZ(0, 0, level.Elevation)));
        }
    }

    public partial class CurveElement
    {
        private Element _lineStyle;
    }

    public partial class CategoryNameMap
    {
        /// <summary>The subcategory of that name (map.Item(name)).</summary>
        public Category this[string key] => Items.TryGetValue(key, out var c) ? c : throw new Exceptions.ArgumentException("No subcategory of that name.");
    }

    public partial class Category
    {
        private Dictionary<GraphicsStyleType, GraphicsStyle> _styles;

        /// <summary>The line style that draws the category (one per style type).</summary>
        public GraphicsStyle GetGraphicsStyle(GraphicsStyleType graphicsStyleType)
        {
            if (_styles == null) _styles = new Dictionary<GraphicsStyleType, GraphicsStyle>();
            if (!_styles.TryGetValue(graphicsStyleType, out var s))
                _styles[graphicsStyleType] = s = new GraphicsStyle(this) { GraphicsStyleType = graphicsStyleType };
            return s;
        }
    }
}

namespace Autodesk.Revit.DB
{
    /// <summary>The references a family places on its instances (the sides of its body here).</summary>
    public enum FamilyInstanceReferenceType { Left = 0, Right = 2, Front = 3, Back = 5 }

    public partial class FamilyInstance
    {
        /// <summary>References to the instance's body faces on that side: Left/Right face along the instance's
        /// -X/+X, Front/Back along its -Y/+Y. Each reference gives the face's centre as its point.</summary>
        public IList<Reference> GetReferences(FamilyInstanceReferenceType referenceType)
        {
            var tr = GetTransform();
            var dir = referenceType == FamilyInstanceReferenceType.Left ? tr.BasisX.Negate()
                    : referenceType == FamilyInstanceReferenceType.Right ? tr.BasisX
                    : referenceType == FamilyInstanceReferenceType.Front ? tr.BasisY.Negate() : tr.BasisY;
            var result = new List<Reference>();
            foreach (var solid in BuildGeometry().OfType<Solid>())
                foreach (var face in solid.FaceList.Where(f => f.FaceNormal.DotProduct(dir) > 1 - 1e-9))
                {
                    var c = face.Vertices.Aggregate(XYZ.Zero, (s, p) => s + p) / face.Vertices.Count;
                    var r = new Reference(this) { Target = face, GlobalPoint = c, ElementReferenceType = ElementReferenceType.REFERENCE_TYPE_SURFACE };
                    face.Reference = r;
                    result.Add(r);
                }
            return result;
        }
    }
}

namespace Autodesk.Revit.Creation
{
    using Autodesk.Revit.DB;
    public partial class FamilyItemFactory
    {
        /// <summary>A line or arc drawn in a view of the family document only (inside a transaction).</summary>
        public DetailCurve NewDetailCurve(View view, Curve geometryCurve)
        {
            if (view == null || geometryCurve == null) throw new Exceptions.ArgumentNullException(view == null ? "view" : "geometryCurve");
            DetailCurve dc = geometryCurve is Arc ? (DetailCurve)new DetailArc(view, geometryCurve) : new DetailLine(view, geometryCurve);
            dc.Category = _doc.OwnerFamily?.FamilyCategory ?? dc.Category;   // a family's lines are of its category
            return _doc.Add(dc);
        }
    }
}
